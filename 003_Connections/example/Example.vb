''' <summary>
''' Gets the factory's single instance and a connection for the host and port given (default localhost 8080).
''' </summary>
Module Example
    Sub Main(ByVal args() As String)
        Dim host As String = If(args.Length > 0, args(0), "localhost")
        Dim port As Short = If(args.Length > 1, Short.Parse(args(1)), 8080S)
        Dim factory As Connections.ConnectionFactory = Connections.ConnectionFactory.Default()
        Console.WriteLine("Factory: {0} (same instance again: {1})", factory.GetType().Name, factory Is Connections.ConnectionFactory.Default())
        Dim connection As Connections.IConnection = factory.CreateConnection(host, port)
        Console.WriteLine("Connection: {0} to {1}:{2}", connection.GetType().Name, connection.Host, connection.Port)
    End Sub
End Module
