// Stand-in for GongSolutions.Wpf.DragDrop.DragDrop: the attached properties IsDragSource,
// IsDropTarget and DropHandler. A drag source ItemsControl starts a WPF drag of the item under the
// mouse once the mouse moves past the system drag distance; a drop target hands WPF's DragOver and
// Drop to its DropHandler (the DefaultDropHandler when none is set).
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;

namespace GongSolutions.Wpf.DragDrop
{
    public static class DragDrop
    {
        private const string DataFormat = "GongSolutions.Wpf.DragDrop";

        private static readonly IDropTarget _defaultDropHandler = new DefaultDropHandler();

        private static DragInfo _pendingDrag;

        /// <summary>
        /// Unlike the library, which also has a DragHandler property that can refuse or shape a
        /// drag and which draws drag and insertion adorners, a drag source here drags the single
        /// item under the mouse without asking any handler, and a drop target shows no insertion
        /// mark.
        /// </summary>
        public static readonly DependencyProperty IsDragSourceProperty = DependencyProperty.RegisterAttached(
            "IsDragSource", typeof(bool), typeof(DragDrop), new UIPropertyMetadata(false, OnIsDragSourceChanged));

        public static readonly DependencyProperty IsDropTargetProperty = DependencyProperty.RegisterAttached(
            "IsDropTarget", typeof(bool), typeof(DragDrop), new UIPropertyMetadata(false, OnIsDropTargetChanged));

        public static readonly DependencyProperty DropHandlerProperty = DependencyProperty.RegisterAttached(
            "DropHandler", typeof(IDropTarget), typeof(DragDrop));

        public static bool GetIsDragSource(UIElement target) { return (bool)target.GetValue(IsDragSourceProperty); }
        public static void SetIsDragSource(UIElement target, bool value) { target.SetValue(IsDragSourceProperty, value); }
        public static bool GetIsDropTarget(UIElement target) { return (bool)target.GetValue(IsDropTargetProperty); }
        public static void SetIsDropTarget(UIElement target, bool value) { target.SetValue(IsDropTargetProperty, value); }
        public static IDropTarget GetDropHandler(UIElement target) { return (IDropTarget)target.GetValue(DropHandlerProperty); }
        public static void SetDropHandler(UIElement target, IDropTarget value) { target.SetValue(DropHandlerProperty, value); }

        private static void OnIsDragSourceChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var element = (UIElement)d;
            element.PreviewMouseLeftButtonDown -= DragSource_PreviewMouseLeftButtonDown;
            element.PreviewMouseLeftButtonUp -= DragSource_PreviewMouseLeftButtonUp;
            element.PreviewMouseMove -= DragSource_PreviewMouseMove;
            if ((bool)e.NewValue)
            {
                element.PreviewMouseLeftButtonDown += DragSource_PreviewMouseLeftButtonDown;
                element.PreviewMouseLeftButtonUp += DragSource_PreviewMouseLeftButtonUp;
                element.PreviewMouseMove += DragSource_PreviewMouseMove;
            }
        }

        private static void OnIsDropTargetChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var element = (UIElement)d;
            element.PreviewDragEnter -= DropTarget_PreviewDragOver;
            element.PreviewDragOver -= DropTarget_PreviewDragOver;
            element.PreviewDrop -= DropTarget_PreviewDrop;
            element.AllowDrop = (bool)e.NewValue;
            if ((bool)e.NewValue)
            {
                element.PreviewDragEnter += DropTarget_PreviewDragOver;
                element.PreviewDragOver += DropTarget_PreviewDragOver;
                element.PreviewDrop += DropTarget_PreviewDrop;
            }
        }

        private static void DragSource_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            _pendingDrag = null;
            var itemsControl = sender as ItemsControl;
            var over = e.OriginalSource as Visual;
            if (itemsControl == null || over == null)
            {
                return;
            }
            var container = ItemsControl.ContainerFromElement(itemsControl, over);
            if (container != null)
            {
                _pendingDrag = new DragInfo(itemsControl, container, e.GetPosition(itemsControl));
            }
        }

        private static void DragSource_PreviewMouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            _pendingDrag = null;
        }

        private static void DragSource_PreviewMouseMove(object sender, MouseEventArgs e)
        {
            var dragInfo = _pendingDrag;
            var itemsControl = sender as ItemsControl;
            if (dragInfo == null || itemsControl == null || e.LeftButton != MouseButtonState.Pressed)
            {
                return;
            }
            var position = e.GetPosition(itemsControl);
            if (Math.Abs(position.X - dragInfo.DragStartPosition.X) < SystemParameters.MinimumHorizontalDragDistance &&
                Math.Abs(position.Y - dragInfo.DragStartPosition.Y) < SystemParameters.MinimumVerticalDragDistance)
            {
                return;
            }
            _pendingDrag = null;
            System.Windows.DragDrop.DoDragDrop(itemsControl, new DataObject(DataFormat, dragInfo), DragDropEffects.Copy | DragDropEffects.Move);
        }

        private static void DropTarget_PreviewDragOver(object sender, DragEventArgs e)
        {
            var dropInfo = CreateDropInfo((UIElement)sender, e);
            HandlerOf((UIElement)sender).DragOver(dropInfo);
            e.Effects = dropInfo.Effects;
            e.Handled = true;
        }

        private static void DropTarget_PreviewDrop(object sender, DragEventArgs e)
        {
            var dropInfo = CreateDropInfo((UIElement)sender, e);
            HandlerOf((UIElement)sender).Drop(dropInfo);
            e.Handled = true;
        }

        private static DropInfo CreateDropInfo(UIElement target, DragEventArgs e)
        {
            var dragInfo = e.Data.GetDataPresent(DataFormat) ? e.Data.GetData(DataFormat) as IDragInfo : null;
            return new DropInfo(target, e, dragInfo);
        }

        private static IDropTarget HandlerOf(UIElement target)
        {
            return GetDropHandler(target) ?? _defaultDropHandler;
        }
    }
}
