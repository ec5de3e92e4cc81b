/*
 * Unescapes Markdown text: a backslash before '#', '!', '+' or '.' is removed and the character is
 * kept.
 */
using System.Text.RegularExpressions;

namespace DFR_Configuration_Editor.Model
{
	public static class MarkdownRegex
	{
		public static string StripSlash(string md) => Regex.Replace(md, @"\\([#!\+\.])", @"$1");
	}
}
