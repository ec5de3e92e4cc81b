/*
 * Two WPF binding converters: one reports whether a bound int is positive, and the other scales a
 * trigger value string by a "first:second" ratio string and returns the result as a whole-number
 * string.
 */
using System;
using System.Windows.Data;

namespace DFR_Configuration_Editor.ViewModel
{
    public class IntGreaterThanZero : IValueConverter
    {
        public Object Convert(Object value, Type targetType, Object parameter,
                                System.Globalization.CultureInfo culture)
        {
            // The unboxing cast needs a boxed int; for example 5 gives true, while 0 and -3 give
            // false.
            return (int)value > 0;
        }

        // No need to implement converting back on a one-way binding 
        public Object ConvertBack(Object value, Type targetType, Object parameter,
                                    System.Globalization.CultureInfo culture)
        {
            return false;
        }
    }

    public class CTPT_Converter : IMultiValueConverter
    {
        public Object Convert(Object[] values, Type targetType, Object parameter,
                                System.Globalization.CultureInfo culture)
        {
            // Return "0:0" when no ratio is given
            try
            {
                // A missing second value or one that is not a string throws here, and the catch
                // turns that into "0:0".
                if (String.IsNullOrEmpty((String)values[1]))
                    return "0:0";
            }
            catch
            {
                return "0:0";
            }

            // Return Voltage*CT_PT Ratio as STRING
            double full_scale_out = 0;

            double.TryParse((String)values[0], out double trigger_val);

            string[] snum = ((String)values[1]).Split(':');

            int.TryParse(snum[0], out int first);
            // With no colon, parsing null yields 0, so the division below is skipped.
            int.TryParse(snum.Length > 1 ? snum[1] : null, out int sec);

            // Example: "120" with "2000:5" gives 2000*120/5 = 48000.
            if (sec > 0)
                full_scale_out = (first * trigger_val) / sec;

            // The "0" format rounds to a whole number, for example 12.6 becomes "13".
            return String.Format("{0:0}", full_scale_out);
        }

        // No need to implement converting back on a one-way binding 
        public object[] ConvertBack(object value, Type[] targetType, object parameter,
            System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
