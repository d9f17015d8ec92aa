// Stand-in for GongSolutions.Wpf.DragDrop.IDragInfo: what is dragged and where it came from.
using System.Collections;

namespace GongSolutions.Wpf.DragDrop
{
    public interface IDragInfo
    {
        /// <summary>The dragged data (the dragged item).</summary>
        object Data { get; }

        /// <summary>The item the drag started on.</summary>
        object SourceItem { get; }

        /// <summary>Its index in the source collection.</summary>
        int SourceIndex { get; }

        /// <summary>The collection the item was dragged from.</summary>
        IEnumerable SourceCollection { get; }
    }
}
