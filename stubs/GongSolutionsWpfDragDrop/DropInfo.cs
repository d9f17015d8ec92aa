// Stand-in for GongSolutions.Wpf.DragDrop.DropInfo: the target collection and insert index under
// the mouse in a drop-target ItemsControl (before the item under the mouse, or after it when the
// mouse is in the item's second half; at the end when over no item).
using System.Collections;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace GongSolutions.Wpf.DragDrop
{
    public class DropInfo : IDropInfo
    {
        /// <summary>
        /// The library's DropInfo also works out the target item, the insert position relative to
        /// it and the visual target, while this stub finds only the target collection and the
        /// insert index.
        /// </summary>
        public DropInfo(UIElement target, DragEventArgs e, IDragInfo dragInfo)
        {
            DragInfo = dragInfo;
            Data = dragInfo != null ? dragInfo.Data : e.Data;
            Effects = DragDropEffects.None;
            var itemsControl = target as ItemsControl;
            if (itemsControl == null)
            {
                return;
            }
            TargetCollection = itemsControl.ItemsSource ?? itemsControl.Items;
            InsertIndex = itemsControl.Items.Count;
            var over = e.OriginalSource as Visual;
            var container = over == null ? null : ItemsControl.ContainerFromElement(itemsControl, over) as FrameworkElement;
            if (container == null)
            {
                return;
            }
            var index = itemsControl.ItemContainerGenerator.IndexFromContainer(container);
            var position = e.GetPosition(container);
            var secondHalf = IsHorizontal(container)
                ? position.X > container.ActualWidth / 2
                : position.Y > container.ActualHeight / 2;
            InsertIndex = secondHalf ? index + 1 : index;
        }

        public object Data { get; private set; }

        public IDragInfo DragInfo { get; private set; }

        public IEnumerable TargetCollection { get; private set; }

        public int InsertIndex { get; private set; }

        public DragDropEffects Effects { get; set; }

        private static bool IsHorizontal(DependencyObject container)
        {
            var panel = VisualTreeHelper.GetParent(container);
            var stackPanel = panel as StackPanel;
            if (stackPanel != null)
            {
                return stackPanel.Orientation == Orientation.Horizontal;
            }
            var virtualizingPanel = panel as VirtualizingStackPanel;
            if (virtualizingPanel != null)
            {
                return virtualizingPanel.Orientation == Orientation.Horizontal;
            }
            var wrapPanel = panel as WrapPanel;
            return wrapPanel != null && wrapPanel.Orientation == Orientation.Horizontal;
        }
    }
}
