''' <summary>
''' Prints the ProxyProtocol values and the one a new setting starts with.
''' </summary>
Module Example
    Sub Main()
        For Each protocol As DSProxySetting.ProxyProtocol In [Enum].GetValues(GetType(DSProxySetting.ProxyProtocol))
            Console.WriteLine("{0} = {1}", protocol, CInt(protocol))
        Next
        Dim unset As DSProxySetting.ProxyProtocol
        Console.WriteLine("Default: {0}", unset)
    End Sub
End Module
