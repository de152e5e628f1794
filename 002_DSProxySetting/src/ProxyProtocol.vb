''' <summary>
''' Lists proxy protocol options, numbered from None = 0 through SocksV5 = 3.
''' </summary>
Public Enum ProxyProtocol
    None
    Tunnel
    SocksV4
    SocksV5
End Enum
