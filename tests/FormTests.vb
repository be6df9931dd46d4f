Imports System.IO
Imports System.Reflection
Imports Xunit
Imports MDTP

'Seznam a tlačítka frmMain, ovládané v tomto procesu tak, jak je volá formulář
Public Class FormTests
    Implements IDisposable

    Private ReadOnly Form As New frmMain

    Private Sub Invoke(ByVal method As String, ParamArray args() As Object)
        GetType(frmMain).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, args)
    End Sub

    Private Sub Load(ParamArray names() As String)
        Invoke("ParseMDTP", New FileInfo(MakeMdtp(names)))
    End Sub

    Private Function List() As ListBox
        Return GetType(frmMain).GetProperty("lstFiles", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form)
    End Function

    Private Function Lines() As String()
        Return List.Items.Cast(Of Object).Select(Function(item) If(TypeOf item Is ListViewItem, item.Text, item)).Cast(Of String).ToArray
    End Function

    Private Function Documents() As frmMain.OneFile()
        Return List.Items.OfType(Of ListViewItem).Select(Function(item) CType(item.Tag, frmMain.OneFile)).ToArray
    End Function

    Private Sub AssertCopies(ParamArray names() As String)
        Assert.Equal(names.Select(Function(name) Content(name)), Documents.Select(Function(doc) File.ReadAllBytes(doc.TempFile)))
    End Sub

    <Fact>
    Public Sub Parse_ListsEachDocumentInOrderWithItsBytes()
        Load("a.txt", "b.txt")
        Assert.Equal({"Dokument: a.txt ver: 1 (1.12.2026) popis 1", "Dokument: b.txt ver: 2 (1.12.2026) popis 2"}, Lines)
        Assert.Equal({Content("a.txt"), Content("b.txt")}, Documents.Select(Function(doc) doc.Content))
    End Sub

    <Fact>
    Public Sub PrintAll_WritesEveryCopyAndListsEachFailure()
        Load("a.txt", "b.txt")
        Invoke("btnPrint_Click", Nothing, EventArgs.Empty)
        AssertCopies("a.txt", "b.txt")
        Dim listed As String() = Lines()
        Assert.Equal(5, listed.Length)
        For i As Integer = 0 To 1
            Assert.StartsWith("CHYBA - ", listed(2 + i))
            Assert.EndsWith(" [ " & listed(i) & " ]", listed(2 + i))
        Next
        Assert.Equal("...Konec tisku", listed(4))
    End Sub

    <Fact>
    Public Sub OpenAll_WritesEveryCopyAndListsEachFailureButRunsNoProgram()
        Load("a.txt", "b.exe")
        Invoke("btnOpen_Click", Nothing, EventArgs.Empty)
        AssertCopies("a.txt", "b.exe")
        Assert.Equal(4, Lines.Length)
        Assert.Equal(Refused("b.exe"), Lines(3))
    End Sub

    <Fact>
    Public Sub DoubleClick_WritesTheSelectedDocumentAloneButRunsNoProgram()
        Load("a.txt", "b.exe")
        List.SelectedIndex = 1
        Invoke("lstFiles_DoubleClick", Nothing, EventArgs.Empty)
        Assert.False(File.Exists(Documents(0).TempFile))
        Assert.Equal(Content("b.exe"), File.ReadAllBytes(Documents(1).TempFile))
        Assert.Equal({Refused("b.exe")}, Lines.Skip(2))
    End Sub

    Private Function Refused(ByVal name As String) As String
        Return "Dokument " & name & " je spustitelný soubor, z bezpečnostních důvodů jej nelze otevřít."
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each doc As frmMain.OneFile In Documents()
            File.Delete(doc.TempFile)
        Next
        Form.Dispose()
        Directory.Delete(TestDir, True)
    End Sub
End Class
