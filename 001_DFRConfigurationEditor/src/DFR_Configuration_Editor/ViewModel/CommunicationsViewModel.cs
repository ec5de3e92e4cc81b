/*
 * Binds the communications settings (two serial port speeds and the modem setup) to the editor UI
 * and converts them to and from stored forms. The view model creates its own Model.Communications
 * instance and refreshes the undo and redo commands when the model's stacks change. It marks the
 * document dirty on any model property change and mirrors the model's HasErrors flag. New and Load
 * overwrite the settings and then clear the undo history. Export packs the modem type, port and
 * speed into one byte and builds the dial string for the trigger file.
 */
using System;
using System.Collections.Specialized;
using System.ComponentModel;
using Trigger_Configuration_File;

namespace DFR_Configuration_Editor.ViewModel
{
    class CommunicationsViewModel : BindableBase
    {
        public Model.Communications communications { get; set; }

        /// <summary>
        /// Any property change on the model sets the dirty flag, whichever property it was.
        /// </summary>
        private void OnPropertyChanged( object sender, PropertyChangedEventArgs e )
        {
            Dirty.Flag.Set();
        }

        public CommunicationsViewModel()
        {
            // Unlike the CDC processor view model, each instance gets its own model object rather
            // than a shared static one.
            communications = new Model.Communications();
            communications.UndoStack.CollectionChanged += UndoStackChanged;
            communications.RedoStack.CollectionChanged += RedoStackChanged;
            communications.PropertyChanged += OnPropertyChanged;
            communications.ErrorsChanged += OnErrorsChanged;
            New();
        }

        private void UndoStackChanged( object sender, NotifyCollectionChangedEventArgs e )
        {
            undo_command.OnCanExecuteChanged();
        }

        private void RedoStackChanged( object sender, NotifyCollectionChangedEventArgs e )
        {
            redo_command.OnCanExecuteChanged();
        }

        private System.Windows.Visibility fHelpPanel = System.Windows.Visibility.Collapsed;

        /// <summary>
        /// Set the Visibility state of the help control.
        /// </summary>
        public System.Windows.Visibility help_panel
        {
            get { return fHelpPanel; }
            // The base. prefix is needed: without it the call binds to the private string overload
            // below, which only raises error notifications.
            set { fHelpPanel = value; base.OnPropertyChanged( "help_panel" ); }
        }

        private SimpleCommand fHelpCommand;

        /// <summary>
        /// Command to switch the Visibility of the help control.
        /// </summary>
        public SimpleCommand help_command
        {
            get
            {
                if( fHelpCommand == null )
                {
                    fHelpCommand = new SimpleCommand()
                    {
                        ExecuteDelegate = x => { help_panel = help_panel == System.Windows.Visibility.Collapsed ? System.Windows.Visibility.Visible : System.Windows.Visibility.Collapsed; }
                    };
                }
                return fHelpCommand;
            }
        }

        private SimpleCommand undo_cmd;
        private SimpleCommand redo_cmd;

        /// <summary>
        /// Command to undo properties changes.
        /// </summary>
        public SimpleCommand undo_command
        {
            get
            {
                if( undo_cmd == null )
                {
                    // The enabled state comes from communications.CanUndo, and UndoStackChanged
                    // triggers re-evaluation whenever the stack changes.
                    undo_cmd = new SimpleCommand()
                    {
                        CanExecuteDelegate = x => { return communications.CanUndo(); },
                        ExecuteDelegate = x => { this.communications.Undo(); }
                    };
                }
                return undo_cmd;
            }
        }

        /// <summary>
        /// Command to redo properties changes.
        /// </summary>
        public SimpleCommand redo_command
        {
            get
            {
                if( redo_cmd == null )
                {
                    redo_cmd = new SimpleCommand()
                    {
                        CanExecuteDelegate = x => { return communications.CanRedo(); },
                        ExecuteDelegate = x => { this.communications.Redo(); }
                    };
                }
                return redo_cmd;
            }
        }

        /// <summary>
        /// Single-string calls inside this class resolve here, so they go to NotifyErrorsChanged
        /// and not to a plain property-changed notification.
        /// </summary>
        private void OnPropertyChanged( string property_changed )
        {
            // This call will evaluate all of the INotifyDataErrorInfo methods and raise the appropriate events
            NotifyErrorsChanged( property_changed );
        }

        public bool has_errors { get; set; }

        /// <summary>
        /// Mirrors the model's HasErrors into has_errors and then announces the change through the
        /// private overload above.
        /// </summary>
        private void OnErrorsChanged( object sender, DataErrorsChangedEventArgs e )
        {
            has_errors = communications.HasErrors;
            OnPropertyChanged( "has_errors" );
        }

        // Set propeties to their default values
        public void New()
        {
            communications.modemPortSpeed = Modem.CommPortSpeed.bps57600;
            communications.com1PortSpeed = Model.Communications.ComPortSpeed.bps115200;
            communications.com2PortSpeed = Model.Communications.ComPortSpeed.bps115200;

            communications.modem = Modem.ModemType.US_Robotics;
            communications.modemPort = Modem.CommPort.COM3;
            // The strings are set to empty rather than left null, so Export's Replace call on
            // modem_init_string has a value to work on.
            communications.modem_init_string = "";
            communications.modem_dial_string = "";
            communications.dialOutOption = Modem.DialOutOption.Disabled;

            // Clear undo and redo stacks after loading
            communications.ClearUndoRedo();
        }

        public void Load( Model.DFRconfig_Communications dfrConfig )
        {
            // Each stored number or code is mapped back to its enumeration through a Get helper
            // rather than cast directly.
            communications.modemPortSpeed = Modem.GetCommPortSpeed( dfrConfig.modem_port_speed );
            communications.com1PortSpeed = Model.Communications.GetComPortSpeed( dfrConfig.com1_port_speed );
            communications.com2PortSpeed = Model.Communications.GetComPortSpeed( dfrConfig.com2_port_speed );

            communications.modem = Modem.GetModemType( dfrConfig.modem_type );
            communications.modemPort = Modem.GetCommPort( dfrConfig.modem_port );
            // Trim removes padding around the stored strings. A null string here would throw
            // NullReferenceException.
            communications.modem_init_string = dfrConfig.modem_init_string.Trim();
            communications.modem_dial_string = dfrConfig.modem_dial_string.Trim();
            communications.dialOutOption = Modem.GetDialOutOption( dfrConfig.dial_out_until );

            // Clear undo and redo stacks after loading
            communications.ClearUndoRedo();
        }

        public void Export( TCF_File tcf )
        {
            // The port speeds written here come from com1_port_speed and com2_port_speed, not from
            // the com1PortSpeed and com2PortSpeed enumerations that New and Load set.
            tcf.recorder_info.com1_port_speed = communications.com1_port_speed;
            tcf.recorder_info.com2_port_speed = communications.com2_port_speed;
            // The three enum values are combined with bitwise OR, so each must occupy its own
            // bits. The result is cast to byte, which drops any bits above the low eight.
            tcf.recorder_info.modem = (byte) ((int) communications.modem | (int) communications.modemPort | (int) communications.modemPortSpeed);
            // The dial string and the init string are joined by '/', carriage returns inside the
            // init string become '_', and one carriage return ends the result. For example, dial
            // "D1" and init "AT\rZ" give "D1/AT_Z\r".
            tcf.recorder_info.dial_string = communications.modem_dial_string + '/' + communications.modem_init_string.Replace( "\r", "_" ) + '\r';
            // The dial-out option is passed as its underlying value, narrowed to a byte.
            tcf.recorder_info.SetDialOutUntil( (byte) communications.dialOutOption );
        }
    }
}
