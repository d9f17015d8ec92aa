// Stand-in for GongSolutions.Wpf.DragDrop.DragInfo: the item a drag starts on in a drag-source ItemsControl.
using System.Collections;
using System.Windows;
using System.Windows.Controls;

namespace GongSolutions.Wpf.DragDrop
{
    public class DragInfo : IDragInfo
    {
        public DragInfo(ItemsControl itemsControl, DependencyObject container, Point dragStartPosition)
        {
            SourceCollection = itemsControl.ItemsSource ?? itemsControl.Items;
            SourceItem = itemsControl.ItemContainerGenerator.ItemFromContainer(container);
            SourceIndex = itemsControl.ItemContainerGenerator.IndexFromContainer(container);
            Data = SourceItem;
            DragStartPosition = dragStartPosition;
        }

        public object Data { get; private set; }

        public object SourceItem { get; private set; }

        public int SourceIndex { get; private set; }

        public IEnumerable SourceCollection { get; private set; }

        /// <summary>Where the mouse went down, relative to the source ItemsControl.</summary>
        public Point DragStartPosition { get; private set; }
    }
}
