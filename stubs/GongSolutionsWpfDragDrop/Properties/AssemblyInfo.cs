// Stand-in for GongSolutions.Wpf.DragDrop: XAML namespace mapping.
using System.Windows.Markup;

[assembly: XmlnsDefinition("urn:gong-wpf-dragdrop", "GongSolutions.Wpf.DragDrop")]
