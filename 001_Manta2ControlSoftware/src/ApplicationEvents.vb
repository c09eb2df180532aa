Namespace My
    Partial Friend Class MyApplication
        ' DiscoveryForm's "x-IA5" encoding comes from the code-page provider, which Mono lacks
        ' unless it is registered.
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
        End Sub
    End Class
End Namespace
