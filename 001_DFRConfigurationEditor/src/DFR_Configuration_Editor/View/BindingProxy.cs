/*
 * Holds any object in a dependency property on a Freezable, so XAML can declare it as a resource
 * and bind to that object.
 */
using System.Windows;

namespace DFR_Configuration_Editor.View
{
    internal class BindingProxy : Freezable
    {
        /// <summary>
        /// Freezable requires this override, because WPF makes its clones through it.
        /// </summary>
        protected override Freezable CreateInstanceCore()
        {
            return new BindingProxy();
        }

        public object DataContext
        {
            get { return GetValue(DataContextProperty); }
            set { SetValue(DataContextProperty, value); }
        }

        public static readonly DependencyProperty DataContextProperty =
            DependencyProperty.Register("DataContext", typeof(object), typeof(BindingProxy));
    }
}
