Imports System.Net
Imports System.IO

Public Class mainForm
    Public WaitFlag As Boolean              ' väntar en stund helt enkelt...
    Public DownloadStarted As Boolean       ' hämtning av fil startad. 
    Public DownloadReady As Boolean         ' hämtning av fil klar
    Public DownloadCancel As Boolean        ' hämtning av filda avbruten i förtid
    Private whereToSave As String           ' FQFN för hämtad/hämtas/donad/donas fil
    Private RemoteFile As String            ' Hela URL för fil som skall hämtas

    Public Sub DownloadComplete(ByVal cancelled As Boolean)
        btnDownload.Enabled = True
        btnCancel.Enabled = False
        If cancelled = True Then
            Label4.Text = "Avruten"
        Else
            Label4.Text = "Komplett nedladdnig klar!"
        End If
        ProgressBar1.Value = 0
    End Sub

    Delegate Sub ChangeTextsSafe(ByVal length As Long, ByVal position As Integer, ByVal percent As Integer, ByVal speed As Double)
    Delegate Sub DownloadCompleteSafe(ByVal cancelled As Boolean)

    Public Sub ChangeTexts(ByVal length As Long, ByVal position As Integer, ByVal percent As Integer, ByVal speed As Double)
        Label4.Text = "Nedladdat " & Math.Round(position / 1024, 0) & " KB av totalt " & Math.Round(length / 1024, 2) & "KB"
        If speed = -1 Then

        Else

        End If
        ProgressBar1.Value = percent
    End Sub

    Private Sub btnDownload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownload.Click
        ProgressBar1.Visible = True             ' Gör laddnings-baren inläst synlig.
        If ZipBox.CheckState <> CheckState.Unchecked Then
            ' hämta packad fil.
            ZipDownload()
        Else
            FullDownload()
        End If
    End Sub

    Public Sub FullDownload()
        '
        ' hmta vanlig icke packad, i stort sett samma som ursprungs program.
        '
        RemoteFile = "http://www.updates.example/Program/bv2_2012.exe"
        SaveFileDialog1.FileName = RemoteFile.Split("/")(RemoteFile.Split("/").Length - 1)
        Dim uppackadfilförnamn As String = "bv2_2012.exe"
        Dim oldBackupFile As String = "bv2_2012_backup.exe"
        Dim hårddiskarea As String = System.Windows.Forms.Application.StartupPath & "\"

        whereToSave = hårddiskarea & uppackadfilförnamn
        On Error GoTo KboForm1
        If Dir(whereToSave) <> "" Then
            ' FIle exist - Kolla om gammal backup file exist. General Problems : Access Denied
            If Dir(hårddiskarea & oldBackupFile) <> "" Then
                ' Gammal fil existerar - Backup exist
                My.Computer.FileSystem.DeleteFile(hårddiskarea & oldBackupFile)
                My.Computer.FileSystem.RenameFile(whereToSave, oldBackupFile)
            Else
                ' Gammal fil existerar inte - Backup exist inte
                My.Computer.FileSystem.RenameFile(whereToSave, oldBackupFile)
            End If
        End If

        DownloadStarted = True
        btnDownload.Enabled = False
        btnCancel.Enabled = True
        DownloadReady = False
        DownloadCancel = False

        'Download file in another thread
        BackgroundWorker1.RunWorkerAsync()
        Do While Not (DownloadReady Or DownloadCancel)
            System.Windows.Forms.Application.DoEvents()
        Loop
        If DownloadCancel Then
            Label4.Text = "Avruten updatering, återställning av tidigare version"
            If Dir(hårddiskarea & oldBackupFile) <> "" Then
                My.Computer.FileSystem.RenameFile(hårddiskarea & oldBackupFile, uppackadfilförnamn)
            End If
        Else
            Label4.Text = "Komplett nedladdnig klar!"
        End If
        ProgressBar1.Value = 0
        WaitFlag = False
        Timer1.Enabled = True
        Do While Not WaitFlag
            System.Windows.Forms.Application.DoEvents()
        Loop

        Process.Start(whereToSave)          ' starta exe-filen
        End            ' Avsluta Uppdateringsprogrammet
KboForm1:
        MsgBox("Fel nr " & Err.Number)
    End Sub

    Public Sub ZipDownload()                ' hämta Packad fil
        '
        ' Hämta packad fil
        '
        Dim packadfilförnamn As String = "bv2_2012.zip",
            uppackadfilförnamn As String = "bv2_2012.exe",
            oldBackupFile As String = "bv2_2012_backup.exe",
            hårddiskarea As String = System.Windows.Forms.Application.StartupPath & "\"
        whereToSave = hårddiskarea & packadfilförnamn
        RemoteFile = "http://www.updates.example/Program/bv2_2012.zip"
        SaveFileDialog1.FileName = RemoteFile.Split("/")(RemoteFile.Split("/").Length - 1)
        If Dir(whereToSave) <> "" Then My.Computer.FileSystem.DeleteFile(whereToSave)
        'remove existing file

        DownloadStarted = True
        btnDownload.Enabled = False
        btnCancel.Enabled = True
        DownloadReady = False
        DownloadCancel = False

        'Download file in another thread
        BackgroundWorker1.RunWorkerAsync()
        Do While Not (DownloadReady Or DownloadCancel)
            System.Windows.Forms.Application.DoEvents()
        Loop
        If DownloadCancel = True Then
            Label4.Text = "Avruten updatering"
        Else
            Label4.Text = "Packad fil nedladdad. Uppackning av fil."
            System.Windows.Forms.Application.DoEvents()
            ' Fälld ut bv2_2012.exe fil finns i area hårddiskarea
            If Dir(hårddiskarea & uppackadfilförnamn) <> "" Then
                ' Fil med rätt namn existerar
                ' Rensa backup Fil
                If Dir(hårddiskarea & oldBackupFile) <> "" Then
                    ' Fil med rätt namn existerar
                    My.Computer.FileSystem.DeleteFile(hårddiskarea & oldBackupFile)

                End If
                My.Computer.FileSystem.RenameFile(hårddiskarea & uppackadfilförnamn, oldBackupFile)
            End If
            If Dir(hårddiskarea & packadfilförnamn) <> "" Then
                ' Packad fil finns, hämtad från hemsida
                If Unzip(hårddiskarea & packadfilförnamn, hårddiskarea) = False Then
                    MessageBox.Show("Upppackningen misslyckades. Prova att packa upp själv eller kör nerladdningen med icke packad fil" & vbNewLine & _
                                    "Fil som hämtades var " & hårddiskarea & packadfilförnamn & vbNewLine & _
                                    "Fil packas up i area " & hårddiskarea)
                End If
                Label4.Text = "Uppackning av fil klar."
            Else
                MessageBox.Show("Kan inte hitta nedladdad packad fil" & vbNewLine & _
                "Fil som hämtades var " & hårddiskarea & packadfilförnamn & vbNewLine & _
                "Fil packas up i area " & hårddiskarea)
            End If
            ProgressBar1.Value = 0
            WaitFlag = False
            Timer1.Enabled = True
            Do While Not WaitFlag
                System.Windows.Forms.Application.DoEvents()
            Loop
            Process.Start(hårddiskarea & uppackadfilförnamn)          ' starta exe-filen
        End If
        End            ' Avsluta Uppdateringsprogrammet
        MsgBox("Fel nr " & Err.Number)
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim request As HttpWebRequest
        Dim response As HttpWebResponse = Nothing

        Try
            request = DirectCast(HttpWebRequest.Create(RemoteFile), HttpWebRequest)
            response = DirectCast(request.GetResponse(), HttpWebResponse)
        Catch ex As Exception
            MessageBox.Show("An error occurred while downloading file. Possibe causes:" & ControlChars.CrLf & "1) File doesn't exist" & ControlChars.CrLf & "2) Remote server error", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Dim d As New DownloadCompleteSafe(AddressOf DownloadComplete)
            Me.Invoke(d, New Object() {True})
            DownloadCancel = True
            Return
        End Try

        Dim fileLength As Long = response.ContentLength
        Dim d2 As New ChangeTextsSafe(AddressOf ChangeTexts)
        Me.Invoke(d2, New Object() {fileLength, 0, 0, 0})

        Dim fs As New FileStream(whereToSave, FileMode.Create)
        Dim sw As New Stopwatch
        Dim speed As Double = -1
        Dim counter As Integer = 0
        Dim totalRead As Int32
        Try
            While True
                If Me.BackgroundWorker1.CancellationPending Then
                    Exit While
                End If

                sw.Start()
                Dim buffer(4095) As Byte
                Dim bytesRead As Integer = response.GetResponseStream.Read(buffer, 0, buffer.Length)
                totalRead += bytesRead
                Dim percentage As Int16 = If(fileLength > 0, CShort(totalRead / fileLength * 100), 0)
                Me.Invoke(d2, New Object() {fileLength, totalRead, percentage, speed})

                If bytesRead = 0 Then
                    Exit While
                End If

                fs.Write(buffer, 0, bytesRead)
                sw.Stop()
                counter += 1
                If counter >= 5 Then
                    speed = 1024 * 20 / (sw.ElapsedMilliseconds / 1000)
                    sw.Reset()
                    counter = 0
                End If
            End While
        Catch ex As Exception
            Me.BackgroundWorker1.CancelAsync()  ' bruten förbindelse eller skrivfel: som Avbryt, delvis hämtad fil tas bort
        End Try
        If totalRead < fileLength Then Me.BackgroundWorker1.CancelAsync() ' förbindelsen stängdes före filens slut
        response.GetResponseStream().Close()
        fs.Close()

        If Me.BackgroundWorker1.CancellationPending Then
            File.Delete(whereToSave)
            DownloadCancel = True
        Else
            DownloadReady = True
        End If
    End Sub

    Private Sub mainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        ' Stängt alla instanser av BV2
        '
        Dim sprocess() As Process = System.Diagnostics.Process.GetProcessesByName("bv2_2012")
        'Try to close each instance of any process named as above variable
        For Each p As Process In sprocess
            p.CloseMainWindow()
        Next
        ZipBox.Parent = PictureBox1
        ZipBox.BackColor = Color.Transparent                ' Bakgrundenn i bildfältet
        ZipBox.ForeColor = Color.White
        Label4.Parent = PictureBox1                             ' Gör img till hemmaposition
        Label4.BackColor = Color.Transparent                ' Bakgrundenn i bildfältet
        Label4.ForeColor = Color.White
        Label4.Text = ""
        Label1.Parent = PictureBox1
        Label1.BackColor = Color.Transparent                ' Bakgrundenn i bildfältet
        Label1.ForeColor = Color.White
        Label1.Text = ""
        Label2.Parent = PictureBox1
        Label2.BackColor = Color.Transparent                ' Bakgrundenn i bildfältet
        Label2.ForeColor = Color.White
        Label2.Text = ""
        Label3.Parent = PictureBox1
        Label3.BackColor = Color.Transparent                ' Bakgrundenn i bildfältet
        Label3.ForeColor = Color.White
        Label3.Text = "UPPDATERING AV INFO SKER!"
        Label5.Parent = PictureBox1
        Label5.BackColor = Color.Transparent                ' Bakgrundenn i bildfältet
        Label5.ForeColor = Color.White
        Label5.Text = ""

        DownloadStarted = False
        Me.Show()
        System.Windows.Forms.Application.DoEvents()
        '
        ' Hämtar Versionsnummer och information lagrad i BV2_2012.exe
        '
        Dim versionInfoBV2 As FileVersionInfo = Nothing
        If Dir(System.Windows.Forms.Application.StartupPath & "\BV2_2012.EXE") <> "" Then versionInfoBV2 = _
            FileVersionInfo.GetVersionInfo(System.Windows.Forms.Application.StartupPath & _
            "\BV2_2012.EXE")         ' Hämta den installerade filens versionsnummer, om den finns
        '
        ' Hämtar info från websajt 
        '
        whereToSave = System.Windows.Forms.Application.StartupPath & "\Infofile.txt"
        If Dir(whereToSave) <> "" Then
            ' File exist
            File.Delete(whereToSave)
        End If

        RemoteFile = "http://www.updates.example/Program/Infofile.txt"
        btnDownload.Enabled = True                          ' Starta-knapp tillgänglig
        Button1.Enabled = True                              ' Starta-knapp tillgänglig
        btnDownload.Visible = False                         ' Starta-knapp inte synlig
        Button1.Visible = False                             ' Starta-knapp inte synlig
        btnCancel.Enabled = True
        DownloadReady = False
        DownloadCancel = False

        'Download file in another thread
        BackgroundWorker1.RunWorkerAsync()
        Timer1.Interval = 5000              ' i millisekunder, 5 sekunder ger fint utrymme att läsa av texterna...
        Timer1.Enabled = True
        Do While Not WaitFlag Or BackgroundWorker1.IsBusy      ' minst 5 sekunder, och tills hämtningen av infofilen är slut
            System.Windows.Forms.Application.DoEvents()
        Loop

        Dim File_year As String = "2012"            ' Default string, detta år
        Dim File_Month As String = "3"             ' Default string, mars 
        Dim File_day As String = "1"                ' Default string, dag 1
        Dim File_createddate As String = "8/1 2013" ' Default string, 8 januari 2013
        If Dir(whereToSave) <> "" Then
            ' Läser in senaste datum filen är skapad (Header = rad 4 ...)
            Dim MyFileReader As System.IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(whereToSave)
            Dim File_header As String = ValuePart(MyFileReader.ReadLine)    ' Läser filens första rad
            File_year = ValuePart(MyFileReader.ReadLine)            ' Läser filens År
            File_Month = ValuePart(MyFileReader.ReadLine)           ' Läser filens Månad
            File_day = ValuePart(MyFileReader.ReadLine)             ' Läser filens Dag i Månad
            File_createddate = ValuePart(MyFileReader.ReadLine)     ' Läser Datum filen skapades
            MyFileReader.Close()
        Else
            ' File DONT exist. 
        End If

        '
        ' Hämtar information om versions-numret
        '
        Label1.Text = "Detta program hämtar hem den senaste programfilen från" & vbNewLine & _
        "hemsidan WWW.UPDATES.EXAMPLE." & vbNewLine & _
        "Existerande programfil sparas som backupfil." & vbNewLine & _
        "Programfilen är i packad utförande ca 5Mb stor i fullformat ca 23Mb" & vbNewLine & _
        "Efter fullföljd nedladdning startar BV2 automatiskt." & vbNewLine & _
        "Filen hämtas till " & System.Windows.Forms.Application.StartupPath & "\"

        Label3.Text = "Version som finns att hämta är " & File_year & "." & File_Month & "." & File_day & " som är skapad " & File_createddate
        If versionInfoBV2 IsNot Nothing Then Label5.Text = "Version som finns att hämta är " & versionInfoBV2.ProductVersion & " som är skapad " & versionInfoBV2.Comments

        Label2.Text = "RichTextBox"
        Button1.Text = "Installera RichTextBox, behövs från version 2012-3-1"
        btnDownload.Visible = True                  ' Starta-knapp synlig
        ZipBox.Visible = True                       ' Val av packad fil synligt
        Button1.Visible = True                      ' Starta-knapp synlig
    End Sub

    Public Function ValuePart(ByVal Text As String) As String
        ' Hämta värdedel efter =-tecken i en text. Tex. läsning av värde i Paramfile
        If InStr(Text, "=") = 0 Then
            Return Trim(Text)       ' Ta bort blanktecken i början och slutet.
        End If
        Dim Värde As String = Mid(Text, InStr(Text, "=") + 1)        ' Läs allt från första = tecknets värde + 1 tecken.
        Värde = Trim(Värde)      ' Ta bort blanktecken i början och slutet.
        Return Värde
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        If DownloadStarted = True Then
            Me.BackgroundWorker1.CancelAsync()
        Else
            End             ' avsluta programmet
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        '
        ' 5 sekunder Timer-cykel
        '
        WaitFlag = True
        Timer1.Enabled = False
    End Sub

    Public Function Unzip(ByVal source As String, ByVal destination As String) As Boolean
        If Dir(source) = "" Then
            Unzip = False
            Exit Function
        End If
        Try
            System.IO.Compression.ZipFile.ExtractToDirectory(source, destination)
        Catch
            Unzip = False
            Exit Function
        End Try
        Unzip = True
        Exit Function
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Hämta och upppacka RichTextBox
        Dim richtxtFile As String = "richtx32.ocx"
        Dim oldrichtxtFile As String = "richtx32.ov2"
        Dim hårddiskarea As String = System.Windows.Forms.Application.StartupPath & "\"
        Dim RunFileWasDown As String = ""

        On Error GoTo KboForm1
        '
        ' Hämta Packad fil RichTextBox.exe
        '
        RemoteFile = "http://www.updates.example/Program/RichTextBox.exe"
        SaveFileDialog1.FileName = RemoteFile.Split("/")(RemoteFile.Split("/").Length - 1)
        whereToSave = hårddiskarea & "RichTextBox.exe"      ' Filen att hämta.
        Dim oldrichtxtFilePath As String = hårddiskarea & oldrichtxtFile
        Dim richtxtFilePath As String = Environ("windir") & "\system32\" & richtxtFile
        RunFileWasDown = " när filen " & RemoteFile & " hämtades"
        If Dir(whereToSave) = "" Then
            DownloadStarted = True
            btnDownload.Enabled = False
            btnCancel.Enabled = True
            DownloadReady = False
            DownloadCancel = False

            '   Nedhämtare till harddisk. 
            'Download file in another thread
            ' Vi hämtar filen med downloade processen eftersom vi vet varifrån filen hämtas ifrån.
            BackgroundWorker1.RunWorkerAsync()
            Do While Not (DownloadReady Or DownloadCancel)
                System.Windows.Forms.Application.DoEvents()
            Loop
            If DownloadCancel Then
                Label4.Text = "Avruten updatering, återställning av tidigare version"
            Else
                Label4.Text = "Komplett nedladdnig klar!"
            End If
            ProgressBar1.Value = 0
            WaitFlag = False
            Timer1.Enabled = True
            Do While Not WaitFlag
                System.Windows.Forms.Application.DoEvents()
            Loop
            btnDownload.Enabled = True                  ' Starta-knapp tillgänglig igen
        End If
        '    nu finns i hämtad packad fil i hårddisk... 

        ' Fälld ut richtxt32.ocx fil  och lagras i area windows/System32/
        RunFileWasDown = " när filen " & whereToSave & " skulle köras!"
        Process.Start(whereToSave)          ' starta exe-filen
        Exit Sub            ' Avsluta Nu
KboForm1:
        MsgBox("Fel nr " & Err.Number & RunFileWasDown)
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

    End Sub
End Class
