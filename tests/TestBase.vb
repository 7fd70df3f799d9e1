Imports System.Reflection
Imports C1.Win.C1TrueDBGrid
Imports TalbeRix
Imports TalbeRix.DMS

''' <summary>
''' Points the library at the SQL Server stand-in that test.sh starts (TALBERIX_CONNECTION).
''' </summary>
<SetUpFixture>
Public Class Setup
    <OneTimeSetUp>
    Public Sub Connect()
        TalbeRix.Globals.conn.sConnectionString = TestBase.ConnectionString
        TalbeRix.Globals.sConnectionString = TestBase.ConnectionString
        TalbeRix.Globals.Mitarbeiternr = 7
        TalbeRix.Globals.TmpFilepath = TestBase.TempPath
    End Sub
End Class

''' <summary>
''' Shared steps: a host window for the control, and a timer that plays the user in modal dialogs
''' and answers message boxes.
''' </summary>
Public MustInherit Class TestBase
    Public Shared ReadOnly ConnectionString As String = Environment.GetEnvironmentVariable("TALBERIX_CONNECTION")
    ''' <summary>
    ''' A server that does not answer; each test's end points the library back at the stand-in.
    ''' </summary>
    Protected Const Unreachable As String = "Data Source=127.0.0.1,1;Initial Catalog=TalbeRix;User ID=sa;Password=standin;Connect Timeout=2"
    Public Shared ReadOnly TempPath As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "talberix-tests-" & Process.GetCurrentProcess().Id)).FullName
    Private Shared NextProdukt As Integer = 1000

    Protected Answers As New Queue(Of DialogResult)
    Protected Questions As New List(Of String)
    Protected DialogSteps As New Queue(Of Action(Of frmDokument))
    Private StepErrors As New List(Of String)
    Private WithEvents Player As Timer
    Private Busy As Boolean
    Private Hosts As New List(Of Form)

    <SetUp>
    Public Sub StartPlayer()
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        Answers.Clear()
        Questions.Clear()
        DialogSteps.Clear()
        StepErrors.Clear()
        Hosts.Clear()
        Player = New Timer With {.Interval = 50}
        Player.Start()
    End Sub

    <TearDown>
    Public Sub StopPlayer()
        Player.Stop()
        For Each frmHost As Form In Hosts
            frmHost.Close()
        Next
        TalbeRix.Globals.conn.sConnectionString = ConnectionString
        TalbeRix.Globals.sConnectionString = ConnectionString
        Assert.That(StepErrors, [Is].Empty)
        Assert.That(DialogSteps, Has.Count.EqualTo(0), "dialog steps left")
    End Sub

    ''' <summary>
    ''' Answers an open message box with the next queued answer (Cancel when none is queued) and runs
    ''' the next dialog step on an open frmDokument.
    ''' </summary>
    Private Sub Player_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Player.Tick
        For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).ToList()
            If frmOpen.GetType().Name = "MessageBoxForm" AndAlso frmOpen.Visible Then
                Questions.Add(CStr(frmOpen.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frmOpen)))
                frmOpen.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.Cancel)
                Return
            End If
        Next
        If Busy OrElse DialogSteps.Count = 0 Then Return
        For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).ToList()
            If TypeOf frmOpen Is frmDokument AndAlso frmOpen.Visible AndAlso frmOpen.Modal Then
                ' Run outside this tick, so that the timer answers the message boxes that the step opens.
                Dim StepAction As Action(Of frmDokument) = DialogSteps.Dequeue()
                Busy = True
                frmOpen.BeginInvoke(New MethodInvoker(Sub()
                                                          Try
                                                              StepAction(CType(frmOpen, frmDokument))
                                                          Catch ex As Exception
                                                              StepErrors.Add(ex.ToString())
                                                          Finally
                                                              Busy = False
                                                          End Try
                                                      End Sub))
                Return
            End If
        Next
    End Sub

    Protected Shared Function NewProduktNr() As Integer
        NextProdukt += 1
        Return NextProdukt
    End Function

    ''' <summary>
    ''' Stores a document for the product as clsDok does it; Aktiv False deactivates it.
    ''' </summary>
    Protected Shared Function AddDocument(ByVal ProduktNr As Integer, ByVal Doktype As Integer, ByVal Bezeichnung As String, ByVal Filename As String, Optional ByVal Aktiv As Boolean = True) As Integer
        Dim Dokument As New clsDok
        Dim Nr As Integer = Dokument.Add_New(ProduktNr, Doktype)
        Dokument.sBezeichnung = Bezeichnung
        Dokument.sFilename = Filename
        Dokument.Save_Data()
        If Not Aktiv Then Dokument.Delete_Dokument(Nr)
        Return Nr
    End Function

    Protected Shared Function LoadDocument(ByVal Nr As Integer) As clsDok
        Dim Dokument As New clsDok
        Dokument.Get_Dokument(Nr)
        Return Dokument
    End Function

    Protected Shared Function TempFile(ByVal Name As String, ByVal Content As Byte()) As String
        Dim sPath As String = IO.Path.Combine(TempPath, Name)
        IO.File.WriteAllBytes(sPath, Content)
        Return sPath
    End Function

    ''' <summary>
    ''' The control in a shown window, set up as a host program sets it up.
    ''' </summary>
    Protected Function Host(ByVal ProduktNr As Integer, Optional ByVal Doktype As Integer = 1, Optional ByVal sConnectionString As String = Nothing) As Dokumente
        Dim frmHost As New Form With {.Size = New Size(800, 400)}
        Dim ctlDokumente As New Dokumente With {.Dock = DockStyle.Fill}
        ctlDokumente.ConnectionString = If(sConnectionString, ConnectionString)
        ctlDokumente.Mitarbeiternr = 7
        ctlDokumente.TempFilePath = TempPath
        ctlDokumente.Doktype = Doktype
        ctlDokumente.ProduktNr = ProduktNr
        frmHost.Controls.Add(ctlDokumente)
        frmHost.Show()
        Hosts.Add(frmHost)
        Pump()
        Return ctlDokumente
    End Function

    ''' <summary>
    ''' Drops data on the grid as a drag and drop from another program does; sStep "OnDragEnter" only
    ''' drags it over the grid. Returns the event's arguments with the effect the grid chose.
    ''' </summary>
    Protected Shared Function Drop(ByVal grdTarget As C1TrueDBGrid, ByVal doData As DataObject, Optional ByVal sStep As String = "OnDragDrop") As DragEventArgs
        Dim deArgs As New DragEventArgs(doData, 0, 10, 40, DragDropEffects.All, DragDropEffects.All)
        GetType(Control).GetMethod(sStep, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grdTarget, New Object() {deArgs})
        Return deArgs
    End Function

    Protected Shared Sub Pump()
        For i As Integer = 1 To 5
            Application.DoEvents()
        Next
    End Sub

    Protected Shared Function Grid(ByVal ctlParent As Control) As C1TrueDBGrid
        Return CType(ctlParent.Controls.Find("C1Dokumente", True)(0), C1TrueDBGrid)
    End Function

    Protected Shared Function Item(ByVal ctlParent As Control, ByVal sName As String) As ToolStripItem
        Dim tsStrip As ToolStrip = Field(Of ToolStrip)(ctlParent, "ToolStrip1")
        If tsStrip.Items.ContainsKey(sName) Then Return tsStrip.Items(sName)
        Return Grid(ctlParent).ContextMenuStrip.Items(sName)
    End Function

    ''' <summary>
    ''' The dialog's save button, then its quit button.
    ''' </summary>
    Protected Shared Sub SaveAndQuit(ByVal frm As frmDokument)
        Item(frm, "TSBtnSave").PerformClick()
        Item(frm, "TSBtnQuit").PerformClick()
    End Sub

    Protected Shared Function Field(Of T As Control)(ByVal ctlParent As Control, ByVal sName As String) As T
        Return CType(ctlParent.Controls.Find(sName, True)(0), T)
    End Function

    ''' <summary>
    ''' The values of one column in the rows that the grid shows, in their order.
    ''' </summary>
    Protected Shared Function ShownValues(ByVal grdData As C1TrueDBGrid, Optional ByVal sColumn As String = "Dokumentnr") As List(Of Object)
        Dim lstNumbers As New List(Of Object)
        Dim iCurrent As Integer = grdData.Bookmark
        Dim i As Integer = 0
        Do
            grdData.Bookmark = i
            If grdData.Bookmark <> i Then Exit Do
            lstNumbers.Add(grdData.Columns(sColumn).Value)
            i += 1
        Loop
        grdData.Bookmark = iCurrent
        Return lstNumbers
    End Function
End Class
