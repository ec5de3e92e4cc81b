using System.Windows;

namespace DFR_Configuration_Editor.ViewModel
{
    /// <summary>
    /// One tab of the main window: its header, the view model shown in it (the window picks the
    /// view by the view model's type), and whether the tab is shown. has_errors follows the view
    /// model's own has_errors.
    /// </summary>
    class TabItem : BindableBase
    {
        public string Header { get; }
        public BindableBase DataContext { get; }

        private Visibility fVisible;
        public Visibility Visible
        {
            get { return fVisible; }
            set
            {
                if (fVisible == value) return;
                fVisible = value;
                OnPropertyChanged("Visible");
            }
        }

        public bool has_errors
        {
            get
            {
                var property = DataContext.GetType().GetProperty("has_errors");
                return property != null && (bool)property.GetValue(DataContext);
            }
        }

        public TabItem(string header, BindableBase dataContext, Visibility visibility)
        {
            Header = header;
            DataContext = dataContext;
            fVisible = visibility;
            // Some view models announce has_errors through ErrorsChanged, others through
            // PropertyChanged, so both are followed.
            DataContext.PropertyChanged += (sender, e) => { if (e.PropertyName == "has_errors") OnPropertyChanged("has_errors"); };
            DataContext.ErrorsChanged += (sender, e) => { if (e.PropertyName == "has_errors") OnPropertyChanged("has_errors"); };
        }
    }
}
