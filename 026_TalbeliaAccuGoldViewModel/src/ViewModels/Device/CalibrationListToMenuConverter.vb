' Turns a list of calibrations, from either of two calibration source types, into a menu tree of
' CalibrationMenuItem objects. Each public Convert builds one flat item per calibration.
' SortAndGroup then orders the items by Label. It gathers items that share a non-empty Group under
' a new parent item whose Header is the group name. Parents are appended after the ungrouped
' items, in the order their group first appears among the sorted labels.
Namespace ViewModels.Device

    Public Class CalibrationListToMenuConverter

        ''' <summary>
        ''' An empty list gives an empty menu. The two overloads differ only in which
        ''' FromCalibration overload they reach.
        ''' </summary>
        Public Shared Function Convert(calibrations As List(Of Devices.MultisensorCalibrationAndCorrection), menuAction As Action(Of CalibrationMenuItem)) As IEnumerable(Of CalibrationMenuItem)
            Return SortAndGroup(CreateMenu(calibrations, menuAction))
        End Function

        Private Shared Function CreateMenu(calibrations As List(Of Devices.MultisensorCalibrationAndCorrection), menuAction As Action(Of CalibrationMenuItem)) As List(Of CalibrationMenuItem)
            Dim res As New List(Of CalibrationMenuItem)
            For Each ycal In calibrations
                Dim menuItem = CalibrationMenuItem.FromCalibration(ycal, menuAction)
                res.Add(menuItem)
            Next
            Return res
        End Function

        Public Shared Function Convert(calibrations As List(Of Astatine.Yukon.YukonCalibration), menuAction As Action(Of CalibrationMenuItem)) As IEnumerable(Of CalibrationMenuItem)
            Return SortAndGroup(CreateMenu(calibrations, menuAction))
        End Function

        Private Shared Function CreateMenu(calibrations As List(Of Astatine.Yukon.YukonCalibration), menuAction As Action(Of CalibrationMenuItem)) As List(Of CalibrationMenuItem)
            Dim res As New List(Of CalibrationMenuItem)
            For Each ycal In calibrations
                Dim menuItem = CalibrationMenuItem.FromCalibration(ycal, menuAction)
                res.Add(menuItem)
            Next
            Return res
        End Function

        ''' <summary>
        ''' Example: labels A (group X), B (no group), C (group Y) and D (group X) sort to A, B, C,
        ''' D. The groups found are X then Y, so the result is B, then X holding A and D, then Y
        ''' holding C.
        ''' </summary>
        Public Shared Function SortAndGroup(menu As List(Of CalibrationMenuItem)) As IEnumerable(Of CalibrationMenuItem)
            ' OrderBy yields a new list, so the caller's list keeps its original order and the
            ' returned list is a different object.
            menu = SortMenu(menu)
            Dim subMenus = SearchGroups(menu)
            BuildSubMenus(menu, subMenus)
            Return menu
        End Function

        Private Shared Function SortMenu(menu As List(Of CalibrationMenuItem)) As List(Of CalibrationMenuItem)
            Return menu.OrderBy(Function(k) k.Label).ToList()
        End Function

        ''' <summary>
        ''' Collects distinct, non-empty group names in the order they first occur in the sorted
        ''' menu, which fixes the order of the parent items.
        ''' </summary>
        Private Shared Function SearchGroups(menu As List(Of CalibrationMenuItem)) As List(Of String)
            Dim groups As New List(Of String)
            For Each menuEntry In menu
                If IsValidGroupLabel(groups, menuEntry.Group) Then
                    groups.Add(menuEntry.Group)
                End If
            Next
            Return groups
        End Function

        Private Shared Function IsValidGroupLabel(groups As List(Of String), groupName As String) As Boolean
            Return Not groups.Contains(groupName) AndAlso Not String.IsNullOrEmpty(groupName)
        End Function

        Private Shared Sub BuildSubMenus(menu As List(Of CalibrationMenuItem), subMenus As List(Of String))
            For Each subMenuHeader In subMenus
                Dim subMenuItems As New List(Of CalibrationMenuItem)
                ' Only item headers change inside this loop. Removing from menu while For Each
                ' walks it would throw, so removal waits until afterwards.
                For Each menuItem In menu
                    If BelongsToGroup(menuItem, subMenuHeader) Then
                        MoveToSubMenu(menuItem, subMenuItems)
                    End If
                Next
                ' CalibrationMenuItem has no Equals override, so Remove matches by reference and
                ' exactly the gathered instances leave the top level.
                RemoveSubMenuItemsFromTopLevel(menu, subMenuItems)
                InsertSubMenu(menu, subMenuHeader, subMenuItems)
            Next
        End Sub

        Private Shared Sub RemoveSubMenuItemsFromTopLevel(menu As List(Of CalibrationMenuItem), subMenuItems As List(Of CalibrationMenuItem))
            For Each itm In subMenuItems
                menu.Remove(itm)
            Next
        End Sub

        Private Shared Sub InsertSubMenu(menu As List(Of CalibrationMenuItem), subMenuHeader As String, subMenuItems As List(Of CalibrationMenuItem))
            ' The parent has no Group, Label or MenuCommand. Because group names are never empty,
            ' a later pass over another group never pulls this parent in.
            Dim subMenu As New CalibrationMenuItem With {
                .Header = subMenuHeader,
                .SubMenuItems = subMenuItems
            }
            menu.Add(subMenu)
        End Sub

        Private Shared Function BelongsToGroup(item As CalibrationMenuItem, subMenuHeader As String) As Boolean
            Return item.Group = subMenuHeader
        End Function

        Private Shared Sub MoveToSubMenu(menuEntry As CalibrationMenuItem, subMenuItems As List(Of CalibrationMenuItem))
            ' Inside a submenu the Header becomes the plain Label, replacing the LabelWithGroup
            ' value set by FromCalibration, while the parent's Header carries the group name.
            menuEntry.Header = menuEntry.Label
            subMenuItems.Add(menuEntry)
        End Sub
    End Class

End Namespace
