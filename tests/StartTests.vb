Imports System.Drawing.Printing
Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

'MDTP.exe spuštěný pod Mono jako proces uživatele; jeho okna hledá xdotool podle textu (každý ovládací prvek má své X okno)
Public Class StartTests
    Implements IDisposable

    Private App As Process
    Private ReadOnly TempDir As String = NewDir()
    Private ReadOnly PrinterLabel As String = "Výchozí tiskárna je " & New PrinterSettings().PrinterName & ". Tisk proběhne na ní, pokud není v konkrétní aplikaci nastaveno jinak."

    Private Sub Start(Optional ByVal mdtp As String = Nothing, Optional ByVal printer As Boolean = True)
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MDTP.exe")
        Dim si As New ProcessStartInfo("mono", """" & exe & """" & If(mdtp Is Nothing, "", " """ & mdtp & """")) With {.UseShellExecute = False}
        si.EnvironmentVariables("TMPDIR") = TempDir
        If Not printer Then si.EnvironmentVariables("CUPS_SERVER") = Path.Combine(TempDir, "no-cups.sock")
        App = Process.Start(si)
    End Sub

    Private Function FindWindow(ByVal text As String) As String
        For Each line As String In Run("bash", "-c ""for w in $(xdotool search --onlyvisible --name .); do echo $w $(xdotool getwindowname $w); done""").Split(vbLf)
            If line.Substring(line.IndexOf(" ") + 1) = text Then Return line.Remove(line.IndexOf(" "))
        Next
        Return Nothing
    End Function

    Private Function WaitWindow(ByVal text As String) As String
        Dim window As String = Nothing
        WaitFor(Function()
                    window = FindWindow(text)
                    Return window IsNot Nothing
                End Function, text)
        Return window
    End Function

    Private Sub Click(ByVal window As String)
        Dim info As String = Run("xwininfo", "-id " & window)
        Dim x As Integer = Regex.Match(info, "Absolute upper-left X:\s*(\d+)").Groups(1).Value
        Dim y As Integer = Regex.Match(info, "Absolute upper-left Y:\s*(\d+)").Groups(1).Value
        Run("xdotool", "mousemove " & x + 5 & " " & y + 5 & " click 1")
    End Sub

    Private Function Copies() As String()
        Return Directory.GetFiles(TempDir, "*-tmp-MDTP-*")
    End Function

    'Text MsgBoxu (Ctrl+C jej zkopíruje jako ve Windows), pak OK a program musí skončit
    Private Function MessageAndEnd() As String
        Dim box As String = WaitWindow("MDTP")
        Dim text As String = ""
        WaitFor(Function()
                    Run("xdotool", "key --window " & box & " ctrl+c")
                    text = Run("xclip", "-o -selection clipboard")
                    Return text <> ""
                End Function, "clipboard")
        Click(WaitWindow("OK"))
        Assert.True(App.WaitForExit(10000))
        Return text.Split({"---------------------------" & vbLf}, StringSplitOptions.None)(2).TrimEnd(vbLf)
    End Function

    <Fact>
    Public Sub WithoutFile_SaysItIsInstalledAndEnds()
        Start()
        Assert.Matches("^Program MDTP verze \d+\.\d+\.\d+ je nainstalován a připraven k použití\.$", MessageAndEnd)
    End Sub

    <Fact>
    Public Sub OtherFile_IsRefusedAndEnds()
        Start(WriteFile("dopis.txt", "text"))
        Assert.Equal("Otevíraný soubor není typu MDTP (.mdtp), nelze jej otevřít.", MessageAndEnd)
    End Sub

    <Theory>
    <InlineData("<MDTP><File>")>
    <InlineData("<MDTP><File>@@@</File></MDTP>")>
    Public Sub DamagedMdtp_ShowsTheReasonAndEnds(ByVal xml As String)
        Dim reason As String = Nothing
        Try
            Dim doc As New Xml.XmlDocument
            doc.LoadXml(xml)
            Convert.FromBase64String(doc.InnerText)
        Catch ex As Exception
            reason = ex.Message
        End Try
        Start(WriteFile("poskozeny.mdtp", xml))
        Assert.Equal("Při zpracování souboru došlo k chybě." & vbCrLf & vbCrLf & reason, MessageAndEnd)
    End Sub

    <Fact>
    Public Sub MissingMdtp_LeavesTheWindowOpen()
        Start(Path.Combine(TempDir, "chybi.mdtp"))
        WaitWindow(PrinterLabel)
        Assert.Null(FindWindow("MDTP"))
        Assert.False(App.HasExited)
    End Sub

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub DefaultPrinter_IsNamedAndEnablesPrintAll(ByVal printer As Boolean)
        Start(MakeMdtp("a.txt"), printer)
        WaitWindow(If(printer, PrinterLabel,
                   "Nepodařilo se zjistit, jakou máte nastavenou výchozí tiskárnu. Změňte nastavení ve Windows a spusťte tisk znovu. Bez výchozí tiskárny nelze hromadně tisknout."))
        Click(WaitWindow("Tisknout vše"))
        Threading.Thread.Sleep(3000)
        Assert.Equal(printer, Copies.Length = 1)
    End Sub

    <Fact>
    Public Sub Konec_DeletesTheTemporaryCopiesAndEnds()
        Start(MakeMdtp("a.txt", "b.txt"))
        Click(WaitWindow("Vše otevřít"))
        WaitFor(Function() Copies.Length = 2, "copies")
        Click(WaitWindow("Konec"))
        Assert.True(App.WaitForExit(10000))
        Assert.Empty(Copies)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not App.HasExited Then App.Kill()
        App.WaitForExit()
        Directory.Delete(TestDir, True)
    End Sub
End Class
