Namespace Connections
''' <summary>
''' A connection to the host and port it was made for.
''' </summary>
Friend Class Connection
	Implements IConnection
	Private ReadOnly _host As String
	Private ReadOnly _port As Short
	Friend Sub New(host As String, port As Short)
		_host = host
		_port = port
	End Sub
	Public ReadOnly Property Host As String Implements IConnection.Host
		Get
			Return _host
		End Get
	End Property
	Public ReadOnly Property Port As Short Implements IConnection.Port
		Get
			Return _port
		End Get
	End Property
End Class
End Namespace
