/*
 * Binds the CDC processor settings to the editor UI and moves them between the stored
 * configuration, the model and the trigger file. The view model wraps the model from the static
 * CDCProcessor.Properties. It listens to the model's undo and redo stacks to refresh the two
 * commands' enabled state, to its property changes to mark the document dirty, and to its error
 * changes to mirror HasErrors. New and Load each write a full set of processor properties and then
 * clear the undo history, so those writes cannot be undone. HasAction is a binding converter that
 * reports whether an action code differs from one fixed value.
 */
using DFR_Configuration_Editor.Model;
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Globalization;
using System.Windows;
using System.Windows.Data;
using Trigger_Configuration_File;

namespace DFR_Configuration_Editor.ViewModel
{
    /// <summary>
    /// Returns true for any action code except 64401. The value must arrive boxed as a ushort,
    /// because unboxing any other type throws InvalidCastException.
    /// </summary>
    public class HasAction : IValueConverter
    {
        public object Convert( object value, Type targetType, object parameter, CultureInfo culture )
        {
            return ((ushort) value != 64401);
        }

        /// <summary>
        /// Every call yields false, whatever the input.
        /// </summary>
        public object ConvertBack( object value, Type targetType, object parameter, CultureInfo culture )
        {
            return false;
        }
    }

    class CDCProcessorViewModel : BindableBase
    {
        public CDCProcessor cdc_processor { get; set; }

        /// <summary>
        /// One row of a dispatch table. description has no setter because it is computed from
        /// action through CDC_Actions on each read, so it follows any change to action.
        /// </summary>
        public class dispatch_t
        {
            public int collection_order_index { get; set; }
            public string graph_label { get; set; }
            public ushort action { get; set; }
            public string description { get { return CDC_Actions.GetDescription( action ); } }
            public ushort data_ptr { get; set; }
            public int arg1 { get; set; }
            public int arg2 { get; set; }
        }

        public List<dispatch_t> dispatch_in { get; set; } = new List<dispatch_t>();
        public List<dispatch_t> dispatch_out { get; set; } = new List<dispatch_t>();
        public int data_in_size { get; set; }

        /// <summary>
        /// Any property change raised by the model marks the whole configuration dirty, without
        /// checking which property changed.
        /// </summary>
        private void OnPropertyChanged( object sender, PropertyChangedEventArgs e )
        {
            Dirty.Flag.Set();
        }

        private Visibility fHelpPanel = Visibility.Collapsed;

        /// <summary>
        /// Set the Visibility state of the help control.
        /// </summary>
        public Visibility help_panel
        {
            get { return fHelpPanel; }
            // The base. prefix is required. Without it the call would bind to the private string
            // overload below, which raises error notifications rather than a property change, and
            // the help panel binding would not refresh.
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
                // The command is created on first read and then reused, so every caller gets the
                // same instance.
                if( fHelpCommand == null )
                {
                    fHelpCommand = new SimpleCommand()
                    {
                        ExecuteDelegate = x => { help_panel = help_panel == Visibility.Collapsed ? Visibility.Visible : Visibility.Collapsed; }
                    };
                }
                return fHelpCommand;
            }
        }

        private SimpleCommand undo_cmd;
        private SimpleCommand redo_cmd;

        public CDCProcessorViewModel()
        {
            // The model comes from the static CDCProcessor.Properties rather than being created
            // here, and this constructor adds its handlers to that object.
            cdc_processor = CDCProcessor.Properties;
            cdc_processor.UndoStack.CollectionChanged += UndoStackChanged;
            cdc_processor.RedoStack.CollectionChanged += RedoStackChanged;
            cdc_processor.PropertyChanged += OnPropertyChanged;
            cdc_processor.ErrorsChanged += OnErrorsChanged;
            // New runs after the handlers are attached, so its property writes and its
            // ClearUndoRedo call reach the handlers above.
            New();
        }

        private void UndoStackChanged( object sender, NotifyCollectionChangedEventArgs e )
        {
            // Re-evaluates CanUndo so the undo command enables or disables as entries are pushed
            // or popped.
            undo_command.OnCanExecuteChanged();
        }

        private void RedoStackChanged( object sender, NotifyCollectionChangedEventArgs e )
        {
            redo_command.OnCanExecuteChanged();
        }

        /// <summary>
        /// Command to undo properties changes.
        /// </summary>
        public SimpleCommand undo_command
        {
            get
            {
                if( undo_cmd == null )
                {
                    undo_cmd = new SimpleCommand()
                    {
                        CanExecuteDelegate = x => { return cdc_processor.CanUndo(); },
                        ExecuteDelegate = x => { this.cdc_processor.Undo(); }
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
                        CanExecuteDelegate = x => { return cdc_processor.CanRedo(); },
                        ExecuteDelegate = x => { this.cdc_processor.Redo(); }
                    };
                }
                return redo_cmd;
            }
        }

        /// <summary>
        /// Calls from this class that pass a single string bind to this overload, not to
        /// BindableBase.OnPropertyChanged.
        /// </summary>
        private void OnPropertyChanged( string property_changed )
        {
            // This call will evaluate all of the INotifyDataErrorInfo methods and raise the appropriate events
            NotifyErrorsChanged( property_changed );
        }

        public bool has_errors { get; set; }

        /// <summary>
        /// Copies the model's HasErrors into has_errors. It then reports the change through the
        /// private overload above, so the notification goes through NotifyErrorsChanged.
        /// </summary>
        private void OnErrorsChanged( object sender, DataErrorsChangedEventArgs e )
        {
            has_errors = cdc_processor.HasErrors;
            OnPropertyChanged( "has_errors" );
        }

        // Set propeties to their default values
        public void New()
        {
            // The processor takes the board number after the DCM boards: with 3 DCMs it gets 4.
            cdc_processor.board_number = Information.Properties.number_of_DCMs + 1;
            cdc_processor.comPortSpeed = CDCProcessor.ComPortSpeed.bps230400;
            cdc_processor.irigb_offset = 0;
            cdc_processor.irigb_mask = 0;
            // Integer division truncates at each step. A sample_clock of 5760 gives 5760 / 60 =
            // 96, then 96 / 16 = 6, which is then cast to short.
            cdc_processor.time_spacing = (short)(Memory.Properties.sample_clock / 60 / 16);
            cdc_processor.direct_current_tc = 0.04;

            cdc_processor.power_tc = 200;
            cdc_processor.power_scale = 3;

            cdc_processor.frequency_tc = 0.04;
            cdc_processor.frequency_scale = 4;
            cdc_processor.frequency_shift = 5;
            cdc_processor.frequency_hold_off = 0.35; // seconds

            cdc_processor.adc_offset = 0;

            // Clear undo and redo stacks after loading
            cdc_processor.ClearUndoRedo();
        }

        public void Load( DFRconfig_CDC_Processor cdc )
        {
            cdc_processor.board_number = cdc.board_number;
            // The stored baud rate is mapped to the ComPortSpeed enumeration rather than copied as
            // a number.
            cdc_processor.comPortSpeed = CDCProcessor.GetComPortSpeed( cdc.baud_rate );
            cdc_processor.irigb_offset = cdc.irigb_offset;
            cdc_processor.irigb_mask = cdc.irigb_mask;
            cdc_processor.time_spacing = cdc.time_spacing;
            cdc_processor.direct_current_tc = cdc.direct_current_tc;

            cdc_processor.power_tc = cdc.power_tc;
            cdc_processor.power_scale = cdc.power_scale;

            cdc_processor.frequency_tc = cdc.frequency_tc;
            cdc_processor.frequency_scale = cdc.frequency_scale;
            cdc_processor.frequency_shift = cdc.frequency_shift;
            cdc_processor.frequency_hold_off = cdc.frequency_hold_off; // seconds

            cdc_processor.adc_offset = cdc.adc_offset;

            // Clear undo and redo stacks after loading
            cdc_processor.ClearUndoRedo();
        }

        /// <summary>
        /// Builds the CDC program from the last program slot of the trigger file.
        /// </summary>
        public CDC_Program Export( TCF_File tcf )
        {
            // Index boards - 1 is the last program slot, so tcf.boards must be at least 1. The
            // slot's type is set before it is wrapped in a CDC_Program.
            tcf.programs[tcf.boards - 1].prog_type = ProgType.CONTINUOUS;
            CDC_Program prog = new CDC_Program( tcf.programs[tcf.boards - 1] );
            // Only the fault timings, the board count and the divisor from the trigger file header
            // are copied in; this method reads nothing from cdc_processor.
            prog.tcf_prog.program.prefault = tcf.prefault;
            prog.tcf_prog.program.postfault = tcf.postfault;
            prog.tcf_prog.program.minfault = tcf.minfault;
            prog.tcf_prog.program.maxfault = tcf.maxfault;
            prog.tcf_prog.program.boards = tcf.boards;
            prog.tcf_prog.program.cminus1 = tcf.cminus1;
            prog.tcf_prog.program.slowdown = tcf.software_divisor;

            return prog;
        }
    }
}
