// Stand-in for MdXaml (not served by any registry here): the Markdown-to-FlowDocument
// transform and the scroll viewer that the DFR editor's views name. The work is handed on
// to the served package Markdig.Wpf.
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;

namespace MdXaml
{
    public class Markdown
    {
        public FlowDocument Transform(string text)
        {
            return Markdig.Wpf.Markdown.ToFlowDocument(text ?? string.Empty);
        }
    }

    public class MarkdownScrollViewer : FlowDocumentScrollViewer
    {
        public static readonly DependencyProperty MarkdownProperty = DependencyProperty.Register(
            nameof(Markdown), typeof(string), typeof(MarkdownScrollViewer),
            new PropertyMetadata(null, (d, e) => ((MarkdownScrollViewer)d).Document = new Markdown().Transform((string)e.NewValue)));

        public string Markdown
        {
            get { return (string)GetValue(MarkdownProperty); }
            set { SetValue(MarkdownProperty, value); }
        }
    }
}
