// Stand-in for GongSolutions.Wpf.DragDrop.DefaultDropHandler: moves the dragged item from its
// source collection into the target collection at the insert index (a reorder when both are the
// same list).
using System.Collections;
using System.Windows;

namespace GongSolutions.Wpf.DragDrop
{
    public class DefaultDropHandler : IDropTarget
    {
        /// <summary>Allows a move when the drag came from a drag source and the target is a changeable list.</summary>
        public virtual void DragOver(IDropInfo dropInfo)
        {
            var target = dropInfo.TargetCollection as IList;
            if (dropInfo.DragInfo != null && target != null && !target.IsReadOnly && !target.IsFixedSize)
            {
                dropInfo.Effects = DragDropEffects.Move;
            }
            else
            {
                dropInfo.Effects = DragDropEffects.None;
            }
        }

        /// <summary>
        /// Removes the item from the source list, then inserts it in the target list at InsertIndex.
        /// Within one list, InsertIndex counts the item's old slot, so moving down lands one lower.
        /// </summary>
        public virtual void Drop(IDropInfo dropInfo)
        {
            var target = dropInfo?.TargetCollection as IList;
            if (dropInfo?.DragInfo == null || target == null)
            {
                return;
            }
            var data = dropInfo.Data;
            var insertIndex = dropInfo.InsertIndex;
            var source = dropInfo.DragInfo.SourceCollection as IList;
            if (source != null)
            {
                var index = source.IndexOf(data);
                if (index != -1)
                {
                    source.RemoveAt(index);
                    if (ReferenceEquals(source, target) && index < insertIndex)
                    {
                        insertIndex--;
                    }
                }
            }
            target.Insert(insertIndex, data);
        }
    }
}
