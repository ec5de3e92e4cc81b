/*
 * Gives each model instance its own undo and redo history of property changes. A setter calls
 * PushUndoRedo, directly or through Set, with the value it is about to replace. Undo and Redo pop
 * an entry and write its value back through reflection on the named property. Before that, they
 * set pushRedo or popRedo on the instance, so the setter's own push either lands on the redo stack
 * or leaves the redo stack intact.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Runtime.CompilerServices;

namespace DFR_Configuration_Editor.Model
{
    class UndoableBaseModel : BaseModel
    {
        /// <summary>
        /// In the disabling state, one more change is recorded before recording stops.
        /// </summary>
        private enum UndoRedoState
        {
            enabled = 0,        // Normal State
            disabling = 1,      // Undo/redo get disabled after the next push onto the stack
            disabled = 2
        };

        ObservableCollection<UndoableProperty> undoStack;
        ObservableCollection<UndoableProperty> redoStack;
        UndoRedoState UndoRedoEnabled;

        /// <summary>
        /// These are public fields because Undo and Redo set them with GetField by name, and by
        /// default that finds only public members.
        /// </summary>
        public bool pushRedo;
        public bool popRedo;

        public class UndoableProperty
        {
            public object instance
            {
                get; set;
            }
            public string name
            {
                get; set;
            }
            public object value
            {
                get; set;
            }
        }

        public ObservableCollection<UndoableProperty> UndoStack 
        {
            get 
            {
                if (undoStack == null) undoStack = new ObservableCollection<UndoableProperty>();
                return undoStack; 
            } 
            set { undoStack = value; }        
        }

        public ObservableCollection<UndoableProperty> RedoStack
        {
            get
            {
                if (redoStack == null) redoStack = new ObservableCollection<UndoableProperty>();
                return redoStack;
            }
            set { redoStack = value; }
        }

        public void ClearUndoRedo()
        {
            UndoStack.Clear();
            RedoStack.Clear();
            // Also lifts any disabling or disabled state, so recording resumes.
            UndoRedoEnabled = UndoRedoState.enabled;
            pushRedo = false;
            popRedo = false;
        }

        /// <summary>
        /// The undo history keeps at most 48 entries. The oldest entries are dropped first.
        /// </summary>
        int maxStackSize = 48;
        int MaxStackSize
        {
            get { return maxStackSize; }
            set
            {
                if (maxStackSize == value) return;
                // Values below 1 become 1, and the stack is trimmed at once to the new size.
                maxStackSize = value < 1 ? 1 : value;
                TrimUndoStack();
            }
        }

        void TrimUndoStack()
        {
            // Index 0 holds the oldest change.
            while (maxStackSize < UndoStack.Count)
                UndoStack.RemoveAt(0);
        }

        public void DisableUndoRedo()
        {
            UndoRedoEnabled = UndoRedoState.disabling;
        }

        public void EnableUndoRedo()
        {
            UndoRedoEnabled = UndoRedoState.enabled;
        }

        /// <summary>
        /// Records the old value for undo, stores the new one and announces it. False when the
        /// value is unchanged.
        /// </summary>
        protected bool Set<T>(ref T field, T value, [CallerMemberName] string propertyName = null)
        {
            if (EqualityComparer<T>.Default.Equals(field, value)) return false;
            PushUndoRedo(this, field, propertyName);
            field = value;
            OnPropertyChanged(propertyName);
            return true;
        }

        /// <summary>
        /// The property name defaults to the caller. A call made inside a property setter therefore
        /// records the property's own name, which Undo and Redo need to find it by reflection.
        /// </summary>
        public void PushUndoRedo(object sender, object propValue, [System.Runtime.CompilerServices.CallerMemberName] string propName = null)
        {
            if (UndoRedoEnabled == UndoRedoState.disabled)
                return;

            if (pushRedo)
            {
                // This push comes from a setter run by Undo, so the replaced value is recorded for
                // Redo.
                pushRedo = false;

                RedoStack.Add(new UndoableProperty
                {
                    instance = sender,
                    name = propName,
                    value = propValue
                });
            }
            else 
            {
                // A fresh edit clears the redo history. A change re-applied by Redo keeps it.
                if (popRedo) popRedo = false;
                else RedoStack.Clear();

                UndoStack.Add(new UndoableProperty
                {
                    instance = sender,
                    name = propName,
                    value = propValue
                });
                TrimUndoStack();

            }
            // One push is allowed in the disabling state, then recording stops until
            // EnableUndoRedo or ClearUndoRedo.
            if (UndoRedoEnabled == UndoRedoState.disabling) UndoRedoEnabled = UndoRedoState.disabled;
        }

        public bool CanUndo()
        {
            return UndoStack.Count > 0;
        }

        public void Undo()
        {
            if (UndoStack.Count > 0)
            {
                var last = UndoStack.Last();
                UndoStack.RemoveAt(UndoStack.Count - 1);

                // For example, if is_50Hz went from false to true, the entry holds false. Undo
                // sets pushRedo and writes false, and the setter then pushes true onto the redo
                // stack.
                last.instance.GetType().GetField(nameof(pushRedo)).SetValue(last.instance, true);
                last.instance.GetType().GetProperty(last.name).SetValue(last.instance, last.value);
            }
        }

        public bool CanRedo()
        {
            return RedoStack.Count > 0;
        }

        public void Redo()
        {
            if (RedoStack.Count > 0)
            {
                var last = RedoStack.Last();
                RedoStack.RemoveAt(RedoStack.Count - 1);

                // popRedo makes the setter's push go to the undo stack without clearing the
                // remaining redo entries.
                last.instance.GetType().GetField(nameof(popRedo)).SetValue(last.instance, true);
                last.instance.GetType().GetProperty(last.name).SetValue(last.instance, last.value);
            }
        }
    }
}
