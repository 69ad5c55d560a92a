Namespace My

    ''' <summary>
    ''' My.Application for a web project: MyType Web gives My.Request but no My.Application. One
    ''' instance a request, kept in its HttpContext as VB's My keeps it in a web application, so
    ''' each request logs through a Logger of its own.
    ''' </summary>
    <HideModuleName()>
    Friend Module MyApplicationProperty
        Friend ReadOnly Property Application As MyApplication
            Get
                Dim items As IDictionary = HttpContext.Current.Items
                If items("My.Application") Is Nothing Then items("My.Application") = New MyApplication
                Return CType(items("My.Application"), MyApplication)
            End Get
        End Property
    End Module

End Namespace
