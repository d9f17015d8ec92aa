// Stand-in for GongSolutions.Wpf.DragDrop.IDropInfo: where a drag is over or dropped, and the
// effect the drop handler allows.
using System.Collections;
using System.Windows;

namespace GongSolutions.Wpf.DragDrop
{
    public interface IDropInfo
    {
        /// <summary>The dragged data.</summary>
        object Data { get; }

        /// <summary>The drag's source, or null when the drag did not start on a drag source of this library.</summary>
        IDragInfo DragInfo { get; }

        /// <summary>The collection the data would be inserted into.</summary>
        IEnumerable TargetCollection { get; }

        /// <summary>The index in the target collection at which the data would be inserted.</summary>
        int InsertIndex { get; }

        /// <summary>Set by the drop handler's DragOver: None refuses the drop.</summary>
        DragDropEffects Effects { get; set; }
    }
}
