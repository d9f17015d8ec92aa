#If _MyType <> "Empty" Then

Namespace My
    ''' <summary>
    ''' Module used to define the properties that are available in the My Namespace for WPF
    ''' projects.
    ''' </summary>
    ''' <remarks></remarks>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Module MyWpfExtension
        ''' <summary>
        ''' Each provider keeps one instance per thread and creates it on the first GetInstance call
        ''' on that thread.
        ''' </summary>
        Private s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
        Private s_User As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.ApplicationServices.User)
        Private s_Windows As New ThreadSafeObjectProvider(Of MyWindows)
        Private s_Log As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Logging.Log)

        ''' <summary>
        ''' Returns information about the host computer.
        ''' </summary>
        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                Return s_Computer.GetInstance()
            End Get
        End Property

        ''' <summary>
        ''' Returns Microsoft.VisualBasic.ApplicationServices.User return type for the MyWpfExtension.User property getter.
        ''' </summary>
        ''' <value></value>
        ''' <returns> Returns Microsoft.VisualBasic.ApplicationServices.User.  MyWpfExtension.User is "user-level"
        ''' information about the current user running the application.</returns>
        ''' <remarks>Returns Microsoft.VisualBasic.Logging.User.  The User property provides information about the 
        ''' current user that the application may be running under.</remarks>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property User() As Global.Microsoft.VisualBasic.ApplicationServices.User
            Get
                Return s_User.GetInstance()
            End Get
        End Property

        ''' <summary>
        '''  Returns the Application Log object. The application log is primarily used in
        '''  Windows applications.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Log() As Global.Microsoft.VisualBasic.Logging.Log
            Get
                Return s_Log.GetInstance()
            End Get
        End Property
        ''' <summary>
        ''' Provides access to WPF windows defined in this project. 
        ''' Returns an instance of the MyWindows class
        ''' </summary>
        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend ReadOnly Property Windows() As MyWindows
            <Global.System.Diagnostics.DebuggerHidden()> _
            Get
                Return s_Windows.GetInstance()
            End Get
        End Property

        ''' <summary>
        ''' Provides strongly typed access to all windows defined in this project.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
        <Global.Microsoft.VisualBasic.MyGroupCollection("System.Windows.Window", "Create__Instance__", "Dispose__Instance__", "My.MyWpfExtenstionModule.Windows")> _
        Friend NotInheritable Class MyWindows

            ''' <summary>
            ''' Called by the My.Windows group collection when a window property is read. An
            ''' existing instance is returned unchanged. Otherwise a new window is constructed.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()> _
             Private Shared Function Create__Instance__(Of T As {New, Global.System.Windows.Window})(ByVal instance As T) As T
                If instance Is Nothing Then
                    ' A type already in the table means this thread is still inside that window's
                    ' constructor. Throwing here stops endless recursion through My.Windows.
                    If s_WindowBeingCreated IsNot Nothing Then
                        If s_WindowBeingCreated.ContainsKey(GetType(T)) Then
                            Throw New InvalidOperationException("The window cannot be accessed via My.Windows from the Window constructor.")
                        End If
                    Else
                        ' The table is created lazily, once per thread.
                        s_WindowBeingCreated = New Hashtable
                    End If
                    ' The type is recorded before New T() runs, so a nested request from the
                    ' constructor hits the check above.
                    s_WindowBeingCreated.Add(GetType(T), Nothing)
                    Try
                        Return New T()
                    Finally
                        s_WindowBeingCreated.Remove(GetType(T))
                    End Try
                Else
                    Return instance
                End If
            End Function

            ''' <summary>
            ''' Only the reference is cleared; the window itself is not closed here. The next read
            ''' creates a fresh window, because Create__Instance__ then receives Nothing.
            ''' </summary>
            <Global.System.Diagnostics.DebuggerHidden()> _
            Private Sub Dispose__Instance__(Of T As Global.System.Windows.Window)(ByRef instance As T)
                instance = Nothing
            End Sub

            <Global.System.Diagnostics.DebuggerHidden()> _
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Sub New()
                MyBase.New()
            End Sub

            ''' <summary>
            ''' Equals definition on a type is never meaningful as it represents a singleton instance
            ''' returning a property.
            ''' </summary>
            ''' <param name="o"></param>
            ''' <returns></returns>
            ''' <remarks></remarks>
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function Equals(ByVal o As Object) As Boolean
                Return MyBase.Equals(o)
            End Function
            ''' <summary>
            ''' Hashfunction for type returning hash function of base type.
            ''' </summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function GetHashCode() As Integer
                Return MyBase.GetHashCode
            End Function
            ''' <summary>
            ''' ToString on the this type returns string representation of type.
            ''' </summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Public Overrides Function ToString() As String
                Return MyBase.ToString
            End Function
            ''' <summary>
            '''   Used for accessing the type for the current application
            ''' </summary>
            ''' <remarks></remarks>
            <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)> _
            Friend Shadows Function [GetType]() As Global.System.Type
                Return GetType(MyWindows)
            End Function

            ''' <summary>
            ''' ThreadStatic gives each thread its own table, so the guard detects re-entrancy only
            ''' on the same thread.
            ''' </summary>
            <Global.System.ThreadStatic()> Private Shared s_WindowBeingCreated As Hashtable
        End Class

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
           Friend ReadOnly Property Application() As Global.Talbelia.AccuGold.UI.Application
            Get
                ' Returns Nothing when no Application exists. CType throws InvalidCastException if
                ' the current Application is of another type.
                Return CType(Global.System.Windows.Application.Current, Global.Talbelia.AccuGold.UI.Application)
            End Get
        End Property
    End Module
End Namespace

#End If
