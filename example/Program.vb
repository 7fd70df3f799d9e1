''' <summary>
''' Example host: one window that holds the Dokumente control.
''' Usage: Example.exe CONNECTIONSTRING PRODUKTNR DOKTYPE MITARBEITERNR TEMPFILEPATH
''' </summary>
Module Program
    Sub Main(ByVal args() As String)
        Dim ctlDokumente As New TalbeRix.Dokumente
        ctlDokumente.Dock = DockStyle.Fill
        ctlDokumente.ConnectionString = args(0)
        ctlDokumente.Mitarbeiternr = CInt(args(3))
        ctlDokumente.TempFilePath = args(4)
        ctlDokumente.Doktype = CInt(args(2))
        ctlDokumente.ProduktNr = CInt(args(1))

        Dim frmHost As New Form
        frmHost.Text = "Dokumente zu Produkt " & args(1)
        frmHost.Size = New Size(720, 400)
        frmHost.Controls.Add(ctlDokumente)
        Application.Run(frmHost)
    End Sub
End Module
