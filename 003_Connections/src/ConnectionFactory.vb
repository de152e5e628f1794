' Hands out one shared factory, built on first use of Default by a nested holder class, that
' creates a fresh Connection for each host and port.
Namespace Connections
Friend Class ConnectionFactory
	Inherits ConnectionFactoryBase
	Private Sub New()
	End Sub
	Friend Shared Shadows Function [Default]() As ConnectionFactoryBase
		Return ConnectionFactory.InstanceHolder.Instance
	End Function
	Public Function CreateConnection(host As String, port As Short) As IConnection
		Return New Connection(host, port)
	End Function
	Private NotInheritable Class InstanceHolder
		Friend Shared ReadOnly Instance As ConnectionFactory
		''' <summary>
		''' The runtime runs this once, before Instance is first read, so every Default call returns
		''' the same object.
		''' </summary>
		Shared Sub New()
			Instance = New ConnectionFactory()
		End Sub
		Private Sub New()
		End Sub
	End Class
End Class
End Namespace
