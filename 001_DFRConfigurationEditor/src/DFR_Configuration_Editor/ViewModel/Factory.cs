/*
 * Holds the single factory mode switch, created on first use under a lock, plus the visibility and
 * row-height values that swap factory-only and customer-only parts of the window.
 */
using System.Windows;

namespace DFR_Configuration_Editor.ViewModel
{
    class Factory : BindableBase
    {
        private Factory() { }

        private static Factory instance = null;
        private static readonly object sync_lock = new object();
        public static Factory Mode
        {
            get
            {
                lock (sync_lock)
                {
                    if (instance == null)
                    {
					    instance = new Factory();
                    }
                }
                return instance;
            }
        }

        private bool enabled = false;

        /// <summary>
        /// Assigning the current value does nothing; a real change raises notifications for every
        /// derived property, since those getters raise none of their own.
        /// </summary>
        public bool Enabled {
            get => enabled;
            set
            {
                if (enabled == value)
                {
                    return;
                }
                enabled = value;
                OnPropertyChanged("Enabled");
                OnPropertyChanged("Disabled");
                OnPropertyChanged("show_factory");
                OnPropertyChanged("factory_row");
                OnPropertyChanged("show_customer");
                OnPropertyChanged("customer_row");
            }
        }
        public bool Disabled => !enabled;

        private SimpleCommand toggleFactoryMode;
        /// <summary>
        /// Created on first read; each execution flips Enabled.
        /// </summary>
        public SimpleCommand toggle_factory_mode {
            get
            {
                if (toggleFactoryMode == null)
                {
                    toggleFactoryMode = new SimpleCommand
                    {
                        ExecuteDelegate = x => { Enabled = !Enabled; }
                    };
                }
                return toggleFactoryMode;
            }
        }

        public Visibility show_factory => Enabled ? Visibility.Visible : Visibility.Collapsed;
        /// <summary>
        /// An Auto row sizes to its content and a zero-height row hides it; customer_row is the
        /// reverse, so exactly one of the two rows shows.
        /// </summary>
        public GridLength factory_row => Enabled ? new GridLength(1, GridUnitType.Auto) : new GridLength(0);

        public Visibility show_customer => Enabled ? Visibility.Collapsed : Visibility.Visible;
        public GridLength customer_row => Enabled ? new GridLength(0) : new GridLength(1, GridUnitType.Auto);
    }
}
