Namespace Connections
''' <summary>
''' What a caller gets for a host and port.
''' </summary>
Public Interface IConnection
	ReadOnly Property Host As String
	ReadOnly Property Port As Short
End Interface
End Namespace
