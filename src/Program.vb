''' <summary>
''' Starts teldezo: shows the user guide in a window, on the keyboard panel, or on the
''' troubleshooting panel when the argument trouble is given.
''' </summary>
Module Program

    <STAThread()>
    Sub Main(ByVal args() As String)

        Dim guide As New UserGuide()
        ' The Loaded handler reads trouble, so it is set before the window loads the guide.
        guide.trouble = args.Contains("trouble")

        Dim app As New Application()
        app.Run(New Window With {.Title = "teldezo User Guide", .Width = 1200, .Height = 960, .Content = guide})

    End Sub

End Module
