/*
 * Binds the Sync Clock tab to the shared SyncClock instance. The constructor attaches handlers to
 * the model's undo and redo stacks, property changes and error changes, then calls New so the
 * model starts from defaults with no history. A property change sets the dirty flag and, for
 * sample_clock, asks the fault, analog and digital pages to recompute Tmax. A stack change
 * re-queries the undo or redo command, and an error change copies HasErrors into has_errors. Load
 * copies a saved configuration or falls back to New. Export writes the SCM fields into the trigger
 * file only when an SCM is present.
 */
using System;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Windows;
using DFR_Configuration_Editor.Model;

namespace DFR_Configuration_Editor.ViewModel
{
    /// <summary>
    /// Wraps the shared SyncClock instance for the Sync Clock tab; New, Load and Export move the
    /// SCM settings between defaults, a loaded configuration and the trigger file.
    /// </summary>
    class SyncClockViewModel : BindableBase
    {
        public SyncClock sync_clock { get; set; }
        /// <summary>
        /// Set by the main view model so record-length limits are recomputed when the SCM sample
        /// clock changes; each may be left null.
        /// </summary>
        public Action Fault_UpdateTmax;
        public Action Analog_UpdateTmax;
        public Action Digital_UpdateTmax;

        #region Validation Methods
        /// <summary>
        /// Handles the model's PropertyChanged. It is separate from the inherited
        /// OnPropertyChanged(string), which raises this view model's own properties. Every model
        /// change marks the document dirty.
        /// </summary>
        private void OnPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            Dirty.Flag.Set();
            if (e.PropertyName == "sample_clock")
            {
                Fault_UpdateTmax?.Invoke();
                Analog_UpdateTmax?.Invoke();
                Digital_UpdateTmax?.Invoke();
            }
        }
        /// <summary>
        /// Raises the command's CanExecuteChanged so the undo button enables or disables as soon as
        /// the stack changes.
        /// </summary>
        private void UndoStackChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            undo_command.OnCanExecuteChanged();
        }
        private void RedoStackChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            redo_command.OnCanExecuteChanged();
        }
        private Visibility fHelpPanel = Visibility.Collapsed;
        public Visibility help_panel
        {
            get { return fHelpPanel; }
            // Raises the change on every set, even when the value is unchanged.
            set { fHelpPanel = value; OnPropertyChanged("help_panel"); }
        }
        private SimpleCommand fHelpCommand;
        public SimpleCommand help_command
        {
            get
            {
                if (fHelpCommand == null)
                {
                    fHelpCommand = new SimpleCommand
                    {
                        ExecuteDelegate = x =>
                        {
                            help_panel = (help_panel == Visibility.Collapsed) ? Visibility.Visible : Visibility.Collapsed;
                        }
                    };
                }
                return fHelpCommand;
            }
        }
        private SimpleCommand undo_cmd;
        public SimpleCommand undo_command
        {
            get
            {
                // Created on first read, so the same instance receives every later
                // OnCanExecuteChanged call from UndoStackChanged.
                if (undo_cmd == null)
                {
                    undo_cmd = new SimpleCommand
                    {
                        CanExecuteDelegate = x => sync_clock.CanUndo(),
                        ExecuteDelegate = x => sync_clock.Undo(),
                    };
                }
                return undo_cmd;
            }
        }
        private SimpleCommand redo_cmd;
        public SimpleCommand redo_command
        {
            get
            {
                if (redo_cmd == null)
                {
                    redo_cmd = new SimpleCommand
                    {
                        CanExecuteDelegate = x => sync_clock.CanRedo(),
                        ExecuteDelegate = x => sync_clock.Redo(),
                    };
                }
                return redo_cmd;
            }
        }
        public bool has_errors { get; set; }
        /// <summary>
        /// has_errors is a plain auto-property, so this explicit raise is what lets the view see
        /// the new value.
        /// </summary>
        private void OnErrorsChanged(object sender, DataErrorsChangedEventArgs e)
        {
            has_errors = sync_clock.HasErrors;
            OnPropertyChanged("has_errors");
        }
        #endregion
        public SyncClockViewModel()
        {
            // The singleton is shared: RecorderViewModel.Export reads its sample_clock to set the
            // IRIG-B rate when an SCM is present.
            sync_clock = SyncClock.Properties;
            sync_clock.UndoStack.CollectionChanged += UndoStackChanged;
            sync_clock.RedoStack.CollectionChanged += RedoStackChanged;
            sync_clock.PropertyChanged += OnPropertyChanged;
            sync_clock.ErrorsChanged += OnErrorsChanged;
            New();
        }
        /// <summary>
        /// The same values DFRconfig_SyncClock takes for a recorder without an SCM.
        /// </summary>
        public void New()
        {
            sync_clock.sample_clock = 5760;
            sync_clock.cable_delay = 0;
            sync_clock.glitch_filter = 80;
            sync_clock.irigb_out_offset = -200;
            sync_clock.is_Odd = false;
            // Clearing the history after the defaults are set keeps them from being undone.
            sync_clock.ClearUndoRedo();
        }
        /// <summary>
        /// A configuration saved without an SCM has no sync clock section; it gets the defaults.
        /// </summary>
        public void Load(DFRconfig_SyncClock dfrConfig)
        {
            if (dfrConfig == null)
            {
                New();
                return;
            }
            sync_clock.sample_clock = dfrConfig.sample_clock;
            sync_clock.cable_delay = dfrConfig.cable_delay;
            sync_clock.glitch_filter = dfrConfig.glitch_filter;
            sync_clock.irigb_out_offset = dfrConfig.irigb_out_offset;
            // Only the exact text "Odd" sets is_Odd; any other text, including null, leaves it
            // false.
            sync_clock.is_Odd = dfrConfig.irigb_in_parity == "Odd";
            sync_clock.ClearUndoRedo();
        }
        /// <summary>
        /// A zero SCM sample clock rate tells the recorder (and the import) that there is no SCM.
        /// </summary>
        public void Export(Trigger_Configuration_File.TCF_File tcf, bool has_SCM)
        {
            if (!has_SCM)
            {
                // Only the rate is written here; the trigger file's other SCM fields keep whatever
                // they already held.
                tcf.recorder_info.scm_sample_clock_rate = 0;
                return;
            }
            // In the default unchecked context, the ushort casts keep the low 16 bits, so a
            // negative delay or a rate above 65535 wraps instead of throwing. The default 5760
            // passes unchanged.
            tcf.recorder_info.scm_sample_clock_rate = (ushort)sync_clock.sample_clock;
            tcf.recorder_info.scm_cable_delay = (ushort)sync_clock.cable_delay;
            tcf.recorder_info.scm_glitch_filter = (ushort)sync_clock.glitch_filter;
            tcf.recorder_info.scm_irigb_out_shift = sync_clock.irigb_out_offset;
            tcf.recorder_info.scm_odd_parity = sync_clock.is_Odd;
        }
    }
}
