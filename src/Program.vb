Imports System.IO
Imports Linjevakt.Client.Configuration

Module Program
    ''' <summary>
    ''' Loads the settings from the first argument, or else from LinjevaktClient.json beside the
    ''' exe, and opens the help window; a faulty settings file is reported and ends the program.
    ''' </summary>
    Sub Main(args As String())
        Application.EnableVisualStyles()

        Dim configPath As String = If(args.Length > 0, args(0),
            Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LinjevaktClient.json"))
        Try
            ClientSettings.Load(configPath)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Linjevakt", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

        Application.Run(New HelpForm())
    End Sub
End Module
