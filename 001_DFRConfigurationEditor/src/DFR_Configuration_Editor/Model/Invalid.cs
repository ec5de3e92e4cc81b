/*
 * Each check returns true when its input holds at least one character outside an allowed set,
 * found with a negated regex character class, so false means the text is acceptable. The string
 * properties hold the error messages, each listing an allowed set after a line break. The sets
 * differ slightly: tags drop the space, signal names add '.' and '+', and CDC and PMU names allow
 * '/'.
 */
using System;
using System.Text.RegularExpressions;

namespace DFR_Configuration_Editor.Model
{
	public static class Invalid
	{
		public static bool Station_Name(string name)
		{
			// An empty name has nothing to match, so it returns false and counts as valid.
			var regex = new Regex(@"[^ a-zA-Z0-9#()_-]");
			return regex.IsMatch(name);
		}

		public static string Station
		{
			get => "Station Name contains invalid character(s)." + Environment.NewLine +
				"Valid chars: a-z A-Z 0-9 # ( ) _ - <space>";
		}

		public static bool Tag(string tag)
		{
			var regex = new Regex(@"[^a-zA-Z0-9#()_-]");
			return regex.IsMatch(tag);
		}

		public static string Record_Label
		{
			get => "Record Label contains invalid character(s)." + Environment.NewLine +
				"Valid chars: a-z A-Z 0-9 # ( ) _ -";
		}

		public static bool Signal_Name(string name)
		{
			// Inside the class "//" only admits the slash, and '.', '+' and the final '-' are
			// literal characters.
			var regex = new Regex(@"[^ a-zA-Z0-9#().//_+-]");
			return regex.IsMatch(name);
		}

		public static string Description
		{
			get => "Description contains invalid character(s)." + Environment.NewLine +
				"Valid chars: a-z A-Z 0-9 # ( ) . / _ + - <space>";
		}

		public static string Label
		{
			get => "Label contains invalid character(s)." + Environment.NewLine +
				"Valid chars: a-z A-Z 0-9 # ( ) . / _ - <space>";
		}

		public static bool CDC_Name(string name)
		{
			var regex = new Regex(@"[^ a-zA-Z0-9#()//_-]");
			return regex.IsMatch(name);
		}

		public static string CDC_Description
		{
			get => "CDC Description contains invalid character(s)." + Environment.NewLine +
				"Valid chars: a-z A-Z 0-9 # ( ) / _ - <space>";
		}

		public static bool PMU_Name(string name)
		{
			var regex = new Regex(@"[^ a-zA-Z0-9#()//_-]");
			return regex.IsMatch(name);
		}

		public static string PMU_Description
		{
			get => "PMU Description contains invalid character(s)." + Environment.NewLine +
				"Valid chars: a-z A-Z 0-9 # ( ) / _ - <space>";
		}
	}
}
