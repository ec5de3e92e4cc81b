/*
 * Binds the editor's memory settings, held in the model instance taken from
 * Model.Memory.Properties, to the view and writes them out again. The constructor hooks the
 * model's undo and redo stacks, property changes and error changes, then applies defaults through
 * New. Load fills the same model from a parsed DFR configuration, and Export copies it into the
 * system and trigger configuration files. New and Load both end with ClearUndoRedo. Any model
 * property change sets the shared dirty flag.
 */
using DFR_Configuration_Editor.Model;
using System;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Windows;

namespace DFR_Configuration_Editor.ViewModel
{
    class MemoryViewModel : BindableBase
    {
        public Model.Memory memory { get; set; }
        /// <summary>
        /// Set from outside this class; any left null is skipped when the clock source changes.
        /// </summary>
        public Action Fault_UpdateTmax;
        public Action Analog_UpdateTmax;
        public Action Digital_UpdateTmax;

        #region Validation Methods
        /// <summary>
        /// Every model property change sets the dirty flag. Only a change of use_bus_clock also
        /// invokes the three Tmax callbacks.
        /// </summary>
        private void OnPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            Dirty.Flag.Set();
            if (e.PropertyName == "use_bus_clock")
            {
                Fault_UpdateTmax?.Invoke();
                Analog_UpdateTmax?.Invoke();
                Digital_UpdateTmax?.Invoke();
            }
        }
        /// <summary>
        /// Raising CanExecuteChanged whenever the undo stack changes makes bound controls re-query
        /// memory.CanUndo. RedoStackChanged does the same for CanRedo.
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
            set { fHelpPanel = value; OnPropertyChanged("help_panel"); }
        }
        private SimpleCommand fHelpCommand;
        /// <summary>
        /// Created on first read and then reused. Each execution flips the help panel between
        /// Collapsed and Visible.
        /// </summary>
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
        /// <summary>
        /// Built on first read. Its enabled state comes from memory.CanUndo and is refreshed
        /// through UndoStackChanged.
        /// </summary>
        public SimpleCommand undo_command
        {
            get
            {
                if (undo_cmd == null)
                {
                    undo_cmd = new SimpleCommand
                    {
                        CanExecuteDelegate = x => memory.CanUndo(),
                        ExecuteDelegate = x => memory.Undo(),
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
                        CanExecuteDelegate = x => memory.CanRedo(),
                        ExecuteDelegate = x => memory.Redo(),
                    };
                }
                return redo_cmd;
            }
        }
        /// <summary>
        /// Copies memory.HasErrors. The auto property raises nothing itself, so OnErrorsChanged
        /// announces it by name after each copy.
        /// </summary>
        public bool has_errors { get; set; }
        private void OnErrorsChanged(object sender, DataErrorsChangedEventArgs e)
        {
            has_errors = memory.HasErrors;
            OnPropertyChanged("has_errors");
        }
        #endregion
        public MemoryViewModel()
        {
            // The model comes from Model.Memory.Properties instead of being created here.
            memory = Model.Memory.Properties;
            memory.UndoStack.CollectionChanged += UndoStackChanged;
            memory.RedoStack.CollectionChanged += RedoStackChanged;
            memory.PropertyChanged += OnPropertyChanged;
            memory.ErrorsChanged += OnErrorsChanged;
            // Defaults are applied only after all four handlers are attached.
            New();
        }
        public void New()
        {
            memory.prc_028 = false;
            memory.is_50Hz = false;
            memory.use_bus_clock = true;
            memory.prefault_buffers = 1;
            memory.postfault_buffers = 1;
            // The maximum is raised to 255 before the minimum is assigned, and only then set to
            // minimum + 1. With these defaults it ends at 4 (3 + 1).
            memory.maxfault_buffers = 255;
            memory.minfault_buffers = 3;
            memory.maxfault_buffers = memory.minfault_buffers + 1;
            memory.min_record_required = 1.25;
            memory.memory_limit_buffers = 100;
            memory.overwriteOption = Model.Memory.OverwriteOption.Never;
            memory.ClearUndoRedo();
        }
        public void Load(Model.DFRconfig_Memory dfrConfig)
        {
            memory.prc_028 = dfrConfig.prc_028;
            // Any line frequency other than exactly 50 gives false.
            memory.is_50Hz = dfrConfig.line_frequency == 50;
            // Only the exact text "Bus Clock" selects the bus clock. Any other source string gives
            // false.
            memory.use_bus_clock = dfrConfig.sample_clock_source == "Bus Clock";
            memory.prefault_buffers = dfrConfig.prefault_buffers;
            memory.postfault_buffers = dfrConfig.postfault_buffers;
            // As in New, the maximum is widened to 255 before the loaded minimum is set, and is
            // then replaced by the loaded maximum.
            memory.maxfault_buffers = 255;
            memory.minfault_buffers = dfrConfig.minfault_buffers;
            memory.maxfault_buffers = dfrConfig.maxfault_buffers;
            memory.min_record_required = dfrConfig.min_record_required;
            memory.memory_limit_buffers = dfrConfig.memory_limit_buffers;
            memory.overwriteOption = Model.Memory.GetOverwriteOption(dfrConfig.memory_overwrite);
            memory.ClearUndoRedo();
        }
        public void Export(System_Configuration_File.SCF_File scf, Trigger_Configuration_File.TCF_File tcf)
        {
            scf.scf_binary.collection_info.line_frequency = (ushort)memory.line_frequency;
            scf.scf_binary.collection_info.output_rate = (ushort)memory.sample_clock;
            // These casts are unchecked by default, so a value past the target width keeps only
            // its low bits. For example, 300 prefault buffers would be written as byte 44.
            tcf.prefault = (byte)memory.prefault_buffers;
            tcf.postfault = (byte)memory.postfault_buffers;
            tcf.minfault = (byte)memory.minfault_buffers;
            tcf.maxfault = (byte)memory.maxfault_buffers;
            tcf.recorder_info.memory_limit = (ushort)memory.memory_limit_buffers;
            // The mask receives the overwrite option's underlying numeric value.
            tcf.recorder_info.overwrite_mask = (ushort)memory.overwriteOption;
        }
    }
}
