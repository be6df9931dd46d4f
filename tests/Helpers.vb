Imports System.IO
Imports System.Text
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Helpers
    Public ReadOnly TestDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "MDTP.Tests-" & Guid.NewGuid.ToString)).FullName

    'Soubor .mdtp s dokumenty daných jmen, obsah dokumentu je Content(jméno)
    Function MakeMdtp(ParamArray names() As String) As String
        Dim xml As New StringBuilder("<MDTP>")
        For i As Integer = 0 To names.Length - 1
            xml.AppendFormat("<File Name=""{0}"" Version=""{1}"" CreateDate=""1.12.2026"" VersionDescription=""popis {1}"" Location=""0"" IdForLocation=""{1}"" OriginalName=""{0}"" ContentType=""text/plain"">{2}</File>",
                             names(i), i + 1, Convert.ToBase64String(Content(names(i))))
        Next
        Return WriteFile("dokumenty.mdtp", xml.Append("</MDTP>").ToString)
    End Function

    Function Content(ByVal name As String) As Byte()
        Return Encoding.UTF8.GetBytes("obsah " & name)
    End Function

    Function NewDir() As String
        Return Directory.CreateDirectory(Path.Combine(TestDir, Guid.NewGuid.ToString)).FullName
    End Function

    Function WriteFile(ByVal name As String, ByVal text As String) As String
        Dim file As String = Path.Combine(NewDir(), name)
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    Function Run(ByVal program As String, ByVal args As String) As String
        Dim p As Process = Process.Start(New ProcessStartInfo(program, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        Dim out As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return out
    End Function

    Sub WaitFor(ByVal condition As Func(Of Boolean), ByVal what As String)
        For i As Integer = 1 To 100
            If condition() Then Return
            Threading.Thread.Sleep(200)
        Next
        Throw New TimeoutException(what)
    End Sub
End Module
