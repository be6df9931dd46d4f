Imports System
Imports System.IO
Imports System.Xml
Imports System.Security
Imports System.Diagnostics


Public Class frmMain
    Public Class OneFile
        Public Name As String
        Public Version As String
        Public CreateDate As String
        Public VersionDescription As String
        Public Location As enumFileLocation
        Public Enum enumFileLocation
            ThisMDTP = 0   'Dokument je součástí tohoto .mdtp a nemusí být stahován z webu
            URL = 1        'Dokument je ke stažení z webu a je na něj odkaz tady
            FTP = 2        'Dokument je ke stažení na FTP a je na něj odkaz tady
            Disk = 3       'Dokument je na disku a je na něj odkaz tady
        End Enum
        Public IdForLocation As Integer
        Public OriginalName As String
        Public Content() As Byte                    'Obsah dokumentu
        Public ContentType As String               'Jaký typ dokument reprezentuje. Tohle se zjíšťuje podle přípony a hledá se v databázi přípon ve Windows.
        Public Processed As String
        Public PrintResult As String
        Public TempFile As String
    End Class

    'Přípony spustitelných souborů a skriptů - takový dokument se neotevírá, aby nespustil cizí kód
    Private ReadOnly Spustitelne() As String = {".exe", ".com", ".scr", ".pif", ".bat", ".cmd", ".vbs", ".vbe", ".js", ".jse", ".wsf", ".wsh", ".ps1", ".hta", ".msi", ".msp", ".cpl", ".msc", ".jar", ".lnk", ".url", ".reg", ".inf", ".application"}

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.Show()                                                                           'Zobrazí Form

            Dim MDTPFileName As String = ""
            If Environment.GetCommandLineArgs.Length > 1 Then
                MDTPFileName = Environment.GetCommandLineArgs(1)                                'Jméno otevíraného .mdptp souboru - při spuštění standardním EXE
            End If
            If Not System.AppDomain.CurrentDomain.SetupInformation.ActivationArguments Is Nothing Then
                If Not System.AppDomain.CurrentDomain.SetupInformation.ActivationArguments.ActivationData Is Nothing Then
                    MDTPFileName = System.AppDomain.CurrentDomain.SetupInformation.ActivationArguments.ActivationData(0)                   'Jméno otevíraného .mdptp souboru - při spuštění z IE
                End If
            End If

            'Pokud název .mdtp souboru byl prázdný, Appka nebyla vyvolaná mdtp souborem, spustí se pokud je nainstalována a informuje
            If MDTPFileName = "" Then
                Me.Hide()
                MsgBox("Program MDTP verze " & Application.ProductVersion & " je nainstalován a připraven k použití.")
                EndProgram()
            End If

            'Kontrola že vybrán právě MDTP soubor, jinak končíme
            If LCase(MDTPFileName).EndsWith(".mdtp") = False Then
                MsgBox("Otevíraný soubor není typu MDTP (.mdtp), nelze jej otevřít.")
                EndProgram()
            End If

            If MDTPFileName <> "" Then
                Dim fiMDTP As New FileInfo(MDTPFileName)
                If fiMDTP.Exists Then
                    StartProgress()
                    ParseMDTP(fiMDTP)
                    EndProgress()
                End If
            End If

            'Kontrola že je k dispozici oprávněná výchozná tiskárna
            Dim PrinterName As String
            Dim PrnSt As New System.Drawing.Printing.PrinterSettings
            Try
                PrinterName = PrnSt.PrinterName
            Catch ex As Exception
                PrinterName = ""
            End Try
            If PrinterName <> "" Then
                lblPrinter.Text = "Výchozí tiskárna je " & PrinterName & ". Tisk proběhne na ní, pokud není v konkrétní aplikaci nastaveno jinak."
            Else

                btnPrint.Enabled = False
            End If

        Catch ex As Exception
            Dim Msg As String = "Při zpracování souboru došlo k chybě." & vbCrLf & vbCrLf
            Msg &= ex.Message
            MsgBox(Msg)
            EndProgram()
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        EndProgram()

    End Sub

    Private Sub ParseMDTP(ByVal fi As FileInfo)
        'Přečtení MDTP souboru
        Dim xdoc As New XmlDocument                     'Soubory .mdtp jsou typu XML. Vytvoříme prázdný XML Dokument
        xdoc.XmlResolver = Nothing
        Dim mdtp As String = ""                         'A prázdný string
        Dim sr As StreamReader = fi.OpenText            'Do kterého načteme celý obsah souboru
        mdtp = sr.ReadToEnd()
        sr.Close()
        xdoc.LoadXml(mdtp)                              'A namapujeme jej na XML Dokument

        Dim CntAll As Integer = xdoc.GetElementsByTagName("File").Count    'Kolik souborů k tisku nám mdtp soubor popisuje?
        ProgressBar1.Maximum = CntAll

        'alternativní výpis project jednotlivých souborů
        For Each el As System.Xml.XmlElement In xdoc.GetElementsByTagName("File")
            Dim tmpFile As New OneFile
            Dim TempName As String = System.IO.Path.GetTempFileName()                 'Vytvoří prázdný soubor .tmp, z jehož jména odvodíme jméno kopie
            With tmpFile
                .Content = Convert.FromBase64String(el.FirstChild.Value)              'Obsah souboru 
                .ContentType = el.GetAttribute("ContentType")                         'Jaký typ soubor reprezentuje - používá se k vyhledání ikony
                .CreateDate = el.GetAttribute("CreateDate")                           'Jaké datum mel soubor při vytvoření
                .IdForLocation = el.GetAttribute("IdForLocation")                     'Jaké imterní ido používám ve výchozím systému pro načtení dat
                .Location = el.GetAttribute("Location")                               'Kde je soubor umístěn - když je něčení, tak je načteno z UrL
                .Name = el.GetAttribute("Name")                                       'Jak se soubor jmenoval, když vznikl
                .OriginalName = el.GetAttribute("OriginalName")                       'Jak se jmenuje jeho výchozí verze (pokud existuje)
                .Version = el.GetAttribute("Version")                                 'Číslo verze
                .VersionDescription = el.GetAttribute("VersionDescription")           'Popis verze
                .TempFile = TempName.Replace(".tmp", "-tmp-MDTP-") & System.IO.Path.GetFileName(.Name)  'Jméno temporary souboru pro tisk
            End With
            System.IO.File.Delete(TempName)                                           'Prázdný soubor .tmp už nepotřebujeme
            Dim li As New ListViewItem
            li.Text = "Dokument: " & tmpFile.Name & " ver: " & tmpFile.Version & " (" & tmpFile.CreateDate & ") " & tmpFile.VersionDescription
            li.Tag = tmpFile
            lstFiles.Items.Add(li)
            lstFiles.TopIndex = lstFiles.Items.Count - 1
        Next

    End Sub


    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        StartProgress()
        Dim Chyby As New Collection                                                 'V kolekci očekávané bussiness chyby

        Me.Enabled = False                                                          'Zablokujeme okno, zatím nechceme, aby si na něm někdo dělal co chce
        For Each itm As ListViewItem In lstFiles.Items.Cast(Of Object).Where(Function(item) item.GetType.Name = "ListViewItem" AndAlso item.Tag.GetType.Name = "OneFile")
            Try
                Dim [Of] As OneFile = CType(itm.Tag, OneFile)                       'Připravíme se na zpracování tagu jako jednoho oneFile
                Dim fi As New IO.FileInfo([Of].TempFile)
                If fi.Exists = False Then                                           'Pokud soubor ještě nebyl vytvořen
                    Dim str As Stream = fi.OpenWrite                                'Tak jej vytvoříme
                    str.Write([Of].Content, 0, [Of].Content.Length)
                    str.Close()
                End If

                Dim ProPrint As New System.Diagnostics.Process                                          'Nyní jej musíme vytisknout
                ProPrint.StartInfo.FileName = [Of].TempFile                                             'K tomu použijeme systémový proces
                ProPrint.StartInfo.CreateNoWindow = True                                                'Nechceme, aby různé aplikace někomu na obrazovce skakaly
                ProPrint.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden
                ProPrint.StartInfo.Verb = "print"                                                       'Nechceme nic zobrazovat - zobrazíme až chyboví stav                
                ProPrint.Start()                                                                        'Spustíme tisk
                Try
                    If ProPrint.HasExited = False Then                              ' - Pokud některá vadná aplikace neskončila po dobu 30 sekund
                        ProPrint.WaitForExit(30000)                                 ' - Kteří čekají - vypneme ji enavždy...
                        If ProPrint.HasExited = False Then ProPrint.Kill()          ' - Tak jí i někdy pomozme...
                    End If
                Catch ex As Exception

                End Try
                ProPrint.Close()                                                    'Nechceme záviset na nemile se chovajících aplikacích

                DoProgress()

            Catch ex As Exception
                Dim tmpMsg As String = "CHYBA - " & ex.Message & " [ " & itm.Text & " ]"
                If ex.InnerException IsNot Nothing Then tmpMsg &= " - " & ex.InnerException.Message
                Chyby.Add(tmpMsg)
            End Try
        Next

        For Each tmpMsg As String In Chyby
            lstFiles.Items.Add(tmpMsg)
            lstFiles.TopIndex = lstFiles.Items.Count - 1
        Next
        EndProgress()
        lstFiles.Items.Add("...Konec tisku")
        lstFiles.TopIndex = lstFiles.Items.Count - 1
    End Sub

    Private Sub EndProgram()
        Dim bError As Boolean = False
        Dim Chyby As New Collection                                             'V kolekci očekávané bussiness chyby

        For Each itm As ListViewItem In lstFiles.Items.Cast(Of Object).Where(Function(item) item.GetType.Name = "ListViewItem" AndAlso item.Tag.GetType.Name = "OneFile")
            Dim fi As New IO.FileInfo(itm.Tag.TempFile)
            If fi.Exists = True Then                                            'Smazaní soubor
                Try
                    fi.Delete()
                Catch ex As Exception
                    bError = True
                    Chyby.Add(ex.Message)
                End Try
            End If
        Next

        For Each tmpMsg As String In Chyby
            lstFiles.Items.Add(tmpMsg)
            lstFiles.TopIndex = lstFiles.Items.Count - 1
        Next

        'Pokud nebyla chyba, končí program
        If bError = False Then
            End
        End If
    End Sub

    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        EndProgram()
        e.Cancel = True
    End Sub

    Private Sub lstFiles_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFiles.DoubleClick
        Me.Cursor = Cursors.WaitCursor
        Me.Enabled = False
        Try
            If lstFiles.SelectedItem IsNot Nothing Then
                If lstFiles.SelectedItem.GetType.Name = "ListViewItem" AndAlso lstFiles.SelectedItem.Tag.GetType.Name = "OneFile" Then 'Položka obsahuje soubor, 
                    Dim [Of] As OneFile = CType(lstFiles.SelectedItem.tag, OneFile)                       'Připravíme se na zpracování tagu jako jednoho oneFile
                    Dim fi As New IO.FileInfo([Of].TempFile)
                    If fi.Exists = False Then                                           'Pokud soubor ještě nebyl vytvořen
                        Dim str As Stream = fi.OpenWrite                                'Tak jej vytvoříme
                        str.Write([Of].Content, 0, [Of].Content.Length)
                        str.Close()
                    End If
                    If Spustitelne.Contains(LCase(fi.Extension)) Then Throw New SecurityException("Dokument " & [Of].Name & " je spustitelný soubor, z bezpečnostních důvodů jej nelze otevřít.")
                    Dim ProStart As New System.Diagnostics.Process                                          'Nyní jej spustíme
                    ProStart.StartInfo.FileName = [Of].TempFile                                              'K tomu použijeme systémový proces
                    ProStart.Start()
                End If
            End If

        Catch ex As Exception
            lstFiles.Items.Add(ex.Message)
            lstFiles.TopIndex = lstFiles.Items.Count - 1
        End Try
        Me.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        StartProgress()
        Dim Chyby As New Collection                                                         'V kolekci očekávané bussiness chyby
        For Each itm As ListViewItem In lstFiles.Items.Cast(Of Object).Where(Function(item) item.GetType.Name = "ListViewItem" AndAlso item.Tag.GetType.Name = "OneFile")
            Try
                Dim [Of] As OneFile = CType(itm.Tag, OneFile)                       'Připravíme se na zpracování tagu jako jednoho oneFile
                Dim fi As New IO.FileInfo([Of].TempFile)
                If fi.Exists = False Then                                           'Pokud soubor ještě nebyl vytvořen
                    Dim str As Stream = fi.OpenWrite                                'Tak jej vytvoříme
                    str.Write([Of].Content, 0, [Of].Content.Length)
                    str.Close()
                End If

                If Spustitelne.Contains(LCase(fi.Extension)) Then Throw New SecurityException("Dokument " & [Of].Name & " je spustitelný soubor, z bezpečnostních důvodů jej nelze otevřít.")
                Dim ProStart As New System.Diagnostics.Process                                          'Nyní jej spustíme
                ProStart.StartInfo.FileName = [Of].TempFile                                             'K tomu použijeme systémový proces
                ProStart.Start()

                DoProgress()

            Catch ex As Exception
                Chyby.Add(ex.Message)
            End Try
        Next

        For Each tmpMsg As String In Chyby
            lstFiles.Items.Add(tmpMsg)
            lstFiles.TopIndex = lstFiles.Items.Count - 1
        Next
        EndProgress()

    End Sub

    Private Sub StartProgress()
        Me.Cursor = Cursors.WaitCursor                                                  'a na chvíli zmraz aplikaci protože načítá .mdtp soubor
        Me.Enabled = False
        ProgressBar1.Value = 0
        ProgressBar1.Visible = True
    End Sub

    Private Sub EndProgress()
        ProgressBar1.Visible = False
        ProgressBar1.Value = 0
        Me.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub DoProgress()
        ProgressBar1.Value = Math.Min(ProgressBar1.Value + 1, Me.ProgressBar1.Maximum)
        ProgressBar1.Refresh()
        Me.TopMost = True
        Me.TopMost = False
        System.Windows.Forms.Application.DoEvents()
    End Sub
End Class
