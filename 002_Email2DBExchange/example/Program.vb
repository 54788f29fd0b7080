''' <summary>
''' The calling program's part: fills the folder picker from the arguments, shows it, and prints
''' what it answers.
''' </summary>
Module Program

    <STAThread()>
    Function Main(ByVal Args As String()) As Integer
        If Args.Length < 3 Then
            Console.WriteLine("usage: Email2DBExchangeExample.exe <EWS URL> <user> <password> [<SelectedFoldersXML> [single]]")
            Return 2
        End If
        Dim picker As New Email2DBExchange.frmEmail2DBExchange
        picker.EWSUrl = Args(0)
        picker.UserName = Args(1)
        picker.Password = Args(2)
        If Args.Length > 3 Then picker.SelectedFoldersXML = Args(3)
        picker.SingleSelect = Args.Length > 4 AndAlso Args(4) = "single"
        Console.WriteLine(picker.ShowDialog().ToString)
        Console.WriteLine(picker.SelectedFoldersXML)
        Return 0
    End Function
End Module
