Namespace Connections
''' <summary>
''' Base of the connection factories; ConnectionFactory shadows Default with its single instance.
''' </summary>
Friend MustInherit Class ConnectionFactoryBase
	Friend Shared Function [Default]() As ConnectionFactoryBase
		Return ConnectionFactory.Default()
	End Function
End Class
End Namespace
