Namespace My

    ''' <summary>
    ''' In Excel, which has no managed entry assembly, My.Application.Info describes the add-in's own
    ''' assembly. A managed host (the host stand-in, a test runner) would make it describe the host's
    ''' program instead, so Info is the add-in's assembly here in every host.
    ''' </summary>
    Partial Friend Class MyApplication

        Public Shadows ReadOnly Property Info As New Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(GetType(MyApplication).Assembly)

    End Class

End Namespace
