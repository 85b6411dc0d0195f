''' <summary>
''' Loads the language file given as the first argument, else Deutsch.xml beside the program,
''' and runs the main form in that language.
''' </summary>
Module Program
    Friend WithEvents Lang As New WTLanguageManager.Classes.Language

    <STAThread()> _
    Sub Main(ByVal args As String())
        Dim fileName As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Deutsch.xml")
        If args.Length > 0 Then fileName = args(0)
        Lang.LoadLanguage(fileName)
        Application.Run(New MainForm)
    End Sub

    Private Sub Lang_OnError(ByVal vError As String, ByVal vSourceName As String) Handles Lang.OnError
        Console.WriteLine(vSourceName & ": " & vError)
    End Sub
End Module
