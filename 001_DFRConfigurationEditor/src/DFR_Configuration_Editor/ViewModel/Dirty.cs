/*
 * Keeps one application-wide modified flag, created on first use under a lock. Set marks it once
 * and notifies "modified"; further calls do nothing until Clear, and Disable stops marking.
 */
using System.ComponentModel;

namespace DFR_Configuration_Editor.ViewModel
{
    class Dirty : BindableBase
    {
        private Dirty() { }

        private static Dirty instance = null;
        private static readonly object sync_lock = new object();
        public static Dirty Flag
        {
            get
            {
                lock (sync_lock)
                {
                    if (instance == null)
                    {
                        instance = new Dirty();
                    }
                }
                return instance;
            }
        }

        public bool IsEnabled => enabled;

        private bool enabled = true;

        public bool IsDirty => dirty;

        private bool dirty = false;

        public string modified => dirty ? "modified" : "";

        public void Enable() {
            enabled = true;
        }

        public void Disable() {
            enabled = false;
        }

        /// <summary>
        /// Returns true only on the call that actually turns the flag from clean to dirty.
        /// </summary>
        public bool Set() {
            if (dirty || !enabled) {
                return false;
            }
            dirty = true;
            OnPropertyChanged("modified");
            return true;
        }

        /// <summary>
        /// Same as Set, but with a PropertyChanged handler signature so it can be subscribed
        /// directly.
        /// </summary>
        public void Set(object sender, PropertyChangedEventArgs e) {
            if (dirty || !enabled) {
                return;
            }
            dirty = true;
            OnPropertyChanged("modified");
        }

        /// <summary>
        /// Always notifies, even when already clean.
        /// </summary>
        public void Clear() {
            dirty = false;
            OnPropertyChanged("modified");
        }

    }
}
