Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Aiuti dei test: frmMain aperto come lo apre il programma, le finestre modali (MsgBox, finestre dei file)
' chiuse dal test, e il server SQL di prova (stubs/SqlServer) avviato su una porta libera con un database nuovo.
Module Aiuti
    Public ReadOnly Cartella As String = AppDomain.CurrentDomain.BaseDirectory

    Public Function ApriForm(Optional ByVal Porta As Integer = 1433) As frmMain
        Directory.SetCurrentDirectory(Cartella)
        Directory.CreateDirectory("C:/Progetti_Retail/MASTER/Configs")
        File.WriteAllText("C:/Progetti_Retail/MASTER/Configs/Impostazioni.xml", File.ReadAllText("Impostazioni.xml").Replace("1433", Porta.ToString()))
        Dim F As New frmMain
        F.Show()
        Application.DoEvents()
        Return F
    End Function

    ''' <summary>Clicca il pulsante; a ogni MsgBox risponde Risposta, in una finestra dei file sceglie NomeFile.
    ''' Torna i testi dei MsgBox mostrati.</summary>
    Public Function Clicca(ByVal Pulsante As Button, Optional ByVal NomeFile As String = "", Optional ByVal Risposta As DialogResult = DialogResult.Yes) As List(Of String)
        Dim Messaggi As New List(Of String)
        Dim T As New Timer With {.Interval = 50}
        AddHandler T.Tick, Sub()
                               For Each Fm As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                   If Not Fm.Modal Then Continue For
                                   Dim Testo As FieldInfo = Fm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                   If Testo IsNot Nothing Then
                                       Messaggi.Add(Testo.GetValue(Fm))
                                       Fm.DialogResult = Risposta
                                   Else
                                       Fm.Controls.OfType(Of ComboBox).Where(Function(C) C.GetType() Is GetType(ComboBox))(1).Text = NomeFile
                                       Fm.Controls.OfType(Of Button).First(Function(B) B.Text = "Open" OrElse B.Text = "Save").PerformClick()
                                   End If
                               Next
                           End Sub
        T.Start()
        Pulsante.PerformClick()
        T.Dispose()
        Return Messaggi
    End Function

    Public Function AvviaServer(ByRef Porta As Integer) As Process
        Dim Libera As New TcpListener(IPAddress.Loopback, 0)
        Libera.Start()
        Porta = CType(Libera.LocalEndpoint, IPEndPoint).Port
        Libera.Stop()
        Dim Dll As String = Directory.GetFiles(Path.Combine(Cartella, "../../../../../stubs/SqlServer/bin"), "SqlServer.dll", SearchOption.AllDirectories)(0)
        Dim Server As Process = Process.Start(New ProcessStartInfo("dotnet", """" & Dll & """ " & Porta & " """ & Path.GetTempFileName() & ".db""") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Server.StandardOutput.ReadLine()
        Return Server
    End Function
End Module
