Imports Connections

' Tests share the program's Globals, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The two small libraries: 003's factory and connections, 002's promise about its default.
''' </summary>
Public Class LibrariesTests

    <Fact>
    Public Sub FactoryGivesOneInstance()
        Assert.Same(ConnectionFactory.Default(), ConnectionFactory.Default())
        Assert.Same(ConnectionFactory.Default(), ConnectionFactoryBase.Default())
    End Sub

    <Fact>
    Public Sub ConnectionCarriesItsHostAndPort()
        Dim factory As ConnectionFactory = ConnectionFactory.Default()
        Dim connection As IConnection = factory.CreateConnection("localhost", 3050S)
        Assert.Equal("localhost", connection.Host)
        Assert.Equal(3050S, connection.Port)
    End Sub

    <Fact>
    Public Sub ProxyProtocolDefaultsToNone()
        Dim unset As DSProxySetting.ProxyProtocol
        Assert.Equal(DSProxySetting.ProxyProtocol.None, unset)
        Assert.Equal(New Integer() {0, 1, 2, 3}, [Enum].GetValues(GetType(DSProxySetting.ProxyProtocol)).Cast(Of Integer)().ToArray())
    End Sub
End Class
