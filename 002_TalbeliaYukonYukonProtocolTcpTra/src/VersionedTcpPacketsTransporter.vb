''' <summary>
''' inherits transporter and adds versioning.
''' </summary>
Public Class VersionedTcpPacketsKeepConnectionAliveTransporter
	Inherits VersionedMessageKeepConnectionAliveTransporter
	Implements IDisposable

	Public Sub New(host As String, port As Integer)
		MyBase.New(New TcpPacketsTransporter(host, port))
	End Sub

	''' <summary>
	''' Set by the first Dispose call, so WasDisposed stays True afterwards.
	''' </summary>
	Private _disposedValue As Boolean ' To detect redundant calls

	Public ReadOnly Property WasDisposed As Boolean
		Get
			Return _disposedValue
		End Get
	End Property

	' IDisposable
	Protected Overridable Sub Dispose(disposing As Boolean)
		If Not _disposedValue Then
			If disposing Then
				' Disposing this object also disposes Transporter from the base class, closing
				' its stream.
				If Transporter IsNot Nothing Then Transporter.Dispose()
			End If
		End If
		_disposedValue = True
	End Sub

	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
End Class

''' <summary>
''' inherits transporter and adds versioning.
''' </summary>
Public Class VersionedTcpPacketsTransporter
	Inherits VersionedMessageTransporter
	Implements IDisposable

	Public Sub New(host As String, port As Integer)
		MyBase.New(New TcpPacketsTransporter(host, port))
	End Sub

	''' <summary>
	''' Set by the first Dispose call, so WasDisposed stays True afterwards.
	''' </summary>
	Private _disposedValue As Boolean ' To detect redundant calls

	Public ReadOnly Property WasDisposed As Boolean
		Get
			Return _disposedValue
		End Get
	End Property

	' IDisposable
	Protected Overridable Sub Dispose(disposing As Boolean)
		If Not _disposedValue Then
			If disposing Then
				' Disposing this object also disposes Transporter from the base class, closing
				' its stream.
				If Transporter IsNot Nothing Then Transporter.Dispose()
			End If
		End If
		_disposedValue = True
	End Sub

	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
End Class
