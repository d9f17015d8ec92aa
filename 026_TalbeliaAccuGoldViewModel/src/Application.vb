' Gives the WPF application an Info property that builds a fresh AssemblyInfo from the executing
' assembly on every read.
Imports Microsoft.VisualBasic.ApplicationServices

Friend Class Application
	Inherits System.Windows.Application
	Friend ReadOnly Property Info() As AssemblyInfo
		<DebuggerHidden()>
		Get
			Return New AssemblyInfo(Reflection.Assembly.GetExecutingAssembly())
		End Get
	End Property
End Class
