// Stand-in for GongSolutions.Wpf.DragDrop.IDropTarget: a drop handler.
namespace GongSolutions.Wpf.DragDrop
{
    public interface IDropTarget
    {
        /// <summary>Called while dragging over the target; sets dropInfo.Effects.</summary>
        void DragOver(IDropInfo dropInfo);

        /// <summary>Called when the data is dropped.</summary>
        void Drop(IDropInfo dropInfo);
    }
}
