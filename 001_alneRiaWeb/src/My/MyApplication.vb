Namespace My

    ''' <summary>
    ''' My.Application for a web project: MyType Web gives My.Request but no My.Application. One
    ''' instance serves the whole application, so its Logger is made once.
    ''' </summary>
    <HideModuleName()>
    Friend Module MyApplicationProperty
        Private ReadOnly _Application As New MyApplication

        Friend ReadOnly Property Application As MyApplication
            Get
                Return _Application
            End Get
        End Property
    End Module

End Namespace
