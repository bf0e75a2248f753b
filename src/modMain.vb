' Holds the application's shared state and general helpers. The state covers database and folder
' paths, licence and trial flags, and a buffer for one selected record. The helpers cover files
' and paths, GZip compression, embedded text resources and licensing. proUpdateSecurity reads the
' one Security row through frmMain's adapter, updates its edit counter and dates, may show
' frmLicense, and sets the module's Verze and TrialRunOut before saving the row. GetName, GetPath
' and GetExtension split on the last separator or dot, and IsFile and IsFolder probe existence
' inside Try blocks.
Imports System.IO
Imports System.IO.Compression
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Security
Imports System.Reflection
Imports System.Text
Imports System.Management
Imports System.Data.SqlServerCe

Module modMain

    ''' <summary>
    ''' Carriage return plus line feed, used to break lines inside message box text.
    ''' </summary>
    Public Const NR As String = Chr(13) & Chr(10)
    Public SDFpath As String
    Public REMpath As String
    Public ATTpath As String
    Public SQLInstanceName As String
    Public INIpath As String

    Public WinName As String

    Public Const Passport As String = "InstZarukyTrial.exe"
    Public Const Veslo As String = "<database-password>"

    ''' <summary>
    ''' coAll is a Const, so its value is fixed at compile time and is available when this field is
    ''' initialized.
    ''' </summary>
    Public JmenoLoad As String = coAll
    Public JmenoDef As String = "hlavní"

    Public MenaDB As String
    Public dsSet As New ZarukySpace.dsSetting
    Public CeDatabaze1 As New ceDatabaze

    Public TrialRunOut As Boolean = False
    Public LicenceChanged As Boolean

    Public datFormat As String = "d.M.yyyy H:mm:ss" 'vkládá se i sem protože jinak jsou rozdíly mezi verzemi českou a americkou
    Public SaveCompleted As Boolean = True 'po uložení, aby se nepřeságovalo
    Public Const coRows As Integer = 50 'počet polí v setupu (Datagrid1, Datagrid4)

    ''' <summary>
    ''' Licence level used by proUpdateSecurity. 0 means none was picked and is replaced by 1 with a
    ''' freeware message. 2 gets the trial-expiry warning. 4 skips the licence dialog and is never
    ''' written to the Security row.
    ''' </summary>
    Public Verze As Integer = 2
    Public RemoteXmlName As String = "ZarukyRem.zip"

    Public Const coMods As Integer = 100 'kolik editací bude možných provést v trail verzi

    Public Synchronized As Boolean
    Public OpenedSynchForm As Boolean

    Public Const coAll As String = "všechny" 'text na aktuálně vybranou databázi v Hlavním okně; frmMain.cbJmeno.SelectedIndex = cbJmeno.FindString(coAll)
    Public Structure ThreadValues 'Pro Synch App
        Public Number As Integer
        Public Text As String
        Public OK As Boolean
        ''' <summary>
        ''' Resets to the same values a new structure has, except Text becomes "" rather than
        ''' Nothing.
        ''' </summary>
        Public Sub Clear()
            Number = 0
            Text = ""
            OK = False
        End Sub
    End Structure
    Public ThreadVal As ThreadValues
    ''' <summary>
    ''' Field-by-field copy of one record, with dates and prices kept as text rather than parsed.
    ''' </summary>
    Public Structure SelectedTag
        Public ID As Integer
        Public Database As String
        Public Vec As String
        Public SerNum As String
        Public Faktura As String
        Public PocDat As String
        Public KonDat As String
        Public OptDat As String
        Public Cena As String
        Public Dodavatel As String
        Public Optio1 As String
        Public Optio2 As String
        Public Optio3 As String
        Public Priloha As String
        Public CenaOpt As String
    End Structure
    Public STid As SelectedTag

    Public Function IsFile(ByVal Soubor As String) As Boolean
        ' An empty name returns the default False through Exit Function. An invalid path makes
        ' FileInfo throw, which also gives False. A directory path gives False too, because
        ' FileInfo.Exists is true only for files.
        If Soubor = "" Then Exit Function
        Try
            Dim FI As New FileInfo(Soubor)
            If FI.Exists = False Then
                IsFile = False
                Exit Function
            End If
        Catch
            IsFile = False
            Exit Function
        End Try
        IsFile = True
    End Function
    Public Function KillFile(ByVal FullNamePath As String, Optional ByVal Info As Boolean = True) As Boolean
        ' Returns False only for an empty path. The Finally sets True after a deletion, after a
        ' missing file and after a failed delete alike, so the result does not show whether the
        ' file is gone.
        If FullNamePath = "" Then Exit Function
        Dim FI As New FileInfo(FullNamePath)
        Try
            If FI.Exists = True Then
                FI.Delete()
            End If
        Catch ex As Exception
            If Info Then MsgBox(ex.Message, MsgBoxStyle.Exclamation, ex.Source)
        Finally
            KillFile = True
        End Try
    End Function
    Public Sub CompressFile(ByVal sourceFile As String, ByVal destinationFile As String)
        ' Create the streams and byte arrays needed
        If KillFile(destinationFile) = False Then Exit Sub

        Dim bySource As Byte() = Nothing
        Dim sourceStream As FileStream = Nothing
        Dim destinationStream As FileStream = Nothing
        Dim compressedStream As GZipStream = Nothing
        Try
            ' Read in the file to compress
            sourceStream = New FileStream(sourceFile, FileMode.Open, FileAccess.Read, FileShare.Read)
            ' The whole source is read into memory with a single Read call before compression
            ' starts.
            ReDim bySource(CInt(sourceStream.Length))
            Dim iBytesRead As Integer = sourceStream.Read(bySource, 0, bySource.Length)
            ' Create the compressed file
            destinationStream = New FileStream(destinationFile, _
             FileMode.OpenOrCreate, FileAccess.Write)
            ' leaveOpen True keeps destinationStream open when the GZip stream closes. The Finally
            ' closes compressedStream before destinationStream, so the GZip footer is flushed into
            ' a file that is still open.
            compressedStream = New GZipStream(destinationStream, _
             CompressionMode.Compress, True)
            ' Write the compressed file
            compressedStream.Write(bySource, 0, bySource.Length)
        Catch ex As ApplicationException
            ' Reached only for ApplicationException; file errors such as a missing source reach
            ' the caller once the Finally has closed the streams.
            MessageBox.Show(ex.Message, "Chyba během komprese.", _
             MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Make sure we allways close all streams
            If (Not sourceStream Is Nothing) Then sourceStream.Close()
            If (Not compressedStream Is Nothing) Then compressedStream.Close()
            If (Not destinationStream Is Nothing) Then destinationStream.Close()
        End Try
    End Sub
    Public Sub DecompressFile(ByVal fromSource As String, ByVal toFile As String)
        ' Create the streams and byte arrays needed
        Dim sourceStream As FileStream = New FileStream(fromSource, _
         FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim reader As BinaryReader = New BinaryReader(sourceStream)
        Dim compressedBuffer() As Byte = reader.ReadBytes(sourceStream.Length)
        Dim compressedStream As MemoryStream = _
         New MemoryStream(compressedBuffer)
        Dim destinationStream As FileStream = Nothing
        Dim decompressedStream As GZipStream = Nothing
        Dim quartetBuffer() As Byte = Nothing
        Try
            ' Read the decompressed length of the file from the last four bytes
            decompressedStream = New GZipStream(compressedStream, CompressionMode.Decompress, True)
            quartetBuffer = New Byte(4) {}
            ' A gzip file stores the uncompressed size modulo 2^32 in its last four bytes,
            ' little-endian. BitConverter.ToInt32 reads it back, so trailing bytes 10 27 00 00
            ' (hex) give 10000.
            Dim position As Integer = _
             CInt(compressedStream.Length) - 4
            compressedStream.Position = position
            compressedStream.Read(quartetBuffer, 0, 4)
            ' Rewound so that the GZipStream, built over the same MemoryStream, starts decoding at
            ' the header.
            compressedStream.Position = 0
            Dim lenFle As Integer = BitConverter.ToInt32(quartetBuffer, 0)

            ' Create the decompressed file
            Dim decompressedBuffer() As Byte = New Byte(lenFle + CInt(100)) {}
            ' The buffer is sized from the trailer length plus slack. Read fills it in chunks of
            ' up to 100 bytes at the running offset until it returns 0 at the end of the stream.
            Dim offset As Integer = 0
            Dim totalCount As Integer = 0
            While (True)
                Dim bytesRead As Integer = decompressedStream.Read(decompressedBuffer, offset, CInt(100))
                If bytesRead = 0 Then _
                 Exit While
                offset += bytesRead
                totalCount += bytesRead
            End While
            ' FileMode.Create truncates an existing target, so unlike CompressFile no KillFile
            ' step is needed.
            destinationStream = New FileStream(toFile, FileMode.Create)
            destinationStream.Write(decompressedBuffer, 0, totalCount - 1)
            destinationStream.Flush()
        Catch ex As ApplicationException
            MessageBox.Show(ex.Message, "Chyba během komprese.", _
             MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Make sure we allways close all streams
            If (Not reader Is Nothing) Then reader.Close()
            If (Not sourceStream Is Nothing) Then sourceStream.Close()
            If (Not compressedStream Is Nothing) Then compressedStream.Close()
            If (Not sourceStream Is Nothing) Then sourceStream.Close()
            If (Not decompressedStream Is Nothing) Then decompressedStream.Close()
            If (Not destinationStream Is Nothing) Then destinationStream.Close()
        End Try
    End Sub
    Public Function IsFolder(ByVal Folder As String) As Boolean
        If Folder = "" Then Exit Function
        ' Matched case-insensitively on the last path segment before any disk access, so
        ' "D:\Backup\Windows" is refused too. With a trailing "\" the segment is "" and no name
        ' matches.
        Select Case LCase(GetName(Folder))
            Case "system volume information", "documents and settings", "recycler", "$recycle.bin", "recycled", "windows", "programdata", "msocache", "users"
                Exit Function
        End Select
        Try
            Dim FI As New DirectoryInfo(Folder)
            If FI.Exists = False Then
                IsFolder = False
                Exit Function
            End If
            ' A drive root such as "C:\" has a FullName equal to its Root, so it returns True here
            ' without the attribute test.
            If FI.Root.ToString = FI.FullName Then
                IsFolder = True
                Exit Function
            End If
            ' Attributes are compared for exact equality, so only these three combinations are
            ' refused; a hidden folder that also carries Archive, for example, goes on to the
            ' listing test.
            If FI.Attributes = (FileAttributes.Hidden Or FileAttributes.Directory) Or FI.Attributes = (FileAttributes.ReadOnly Or FileAttributes.Hidden Or FileAttributes.Directory) Or FI.Attributes = (FileAttributes.Hidden Or FileAttributes.System Or FileAttributes.Directory) Then
                Exit Function
            End If
            ' Listing *.txt files probes read access, and the listing itself is discarded. An
            ' access error lands in the Catch and gives False.
            FI.GetFiles("*.txt", SearchOption.TopDirectoryOnly)
        Catch
            IsFolder = False
            Exit Function
        End Try
        IsFolder = True
    End Function
    ''' <summary>
    ''' Last segment after "\" or "/". "C:\a\b.tar.gz" gives "b.tar.gz", or "b.tar" with Extension = False.
    ''' A path ending in "\" gives "". An empty path gives Nothing.
    ''' </summary>
    Public Function GetName(ByVal FullNamePath As String, Optional ByVal Extension As Boolean = True) As String
        If FullNamePath = "" Then Exit Function
        ' For non-empty input, Split always returns at least one element, so UBound is at least 0.
        Dim casti() As String = Split(FullNamePath.Replace("/", "\"), "\")
        Dim filename As String = casti(UBound(casti))
        If Extension Then
            GetName = filename
        Else
            ' LastIndexOf keeps any inner dots. A leading dot, as in ".gitignore", gives zac 0 and
            ' an empty name.
            Dim zac As Integer = filename.LastIndexOf(".")
            If zac = -1 Then
                GetName = filename
            Else
                GetName = filename.Substring(0, zac)
            End If
        End If
    End Function
    Public Function GetPath(ByVal FullNamePath As String) As String
        If FullNamePath = "" Then Exit Function
        ' "C:\a\b.txt" gives "C:\a", without a trailing separator. A path with no "\" or "/" passes
        ' -1 to Left, which throws.
        GetPath = Left(FullNamePath, FullNamePath.Replace("/", "\").LastIndexOf("\"))
    End Function
    Public Function GetExtension(ByVal FullName As String) As String
        If FullName = "" Then Exit Function
        ' Returns the text from the last dot onward. For "a\b.txt" the length is 7 and the last
        ' dot is at 3, so Right takes 4 characters, ".txt". With no dot, LastIndexOf gives -1 and
        ' Right is asked for more characters than exist, which returns the whole string.
        GetExtension = Right(FullName, FullName.Length - FullName.LastIndexOf("."))
    End Function
    Public Function StringToBytes(ByVal Text As String) As Byte()
        ' ASCIIEncoding replaces each non-ASCII character, such as a Czech "ř", with "?" (byte
        ' 63).
        Dim AE As New System.Text.ASCIIEncoding()
        Dim arrBytes() As Byte = AE.GetBytes(Text)
        Return arrBytes
    End Function
    Public Function BytesToString(ByVal arrBytes() As Byte) As String
        Dim strText As String = ""
        For i As Integer = LBound(arrBytes) To UBound(arrBytes)
            ' Chr maps each byte through the current ANSI code page, so bytes above 127 become
            ' code-page characters rather than being decoded as UTF-8.
            strText += Chr(arrBytes(i))
        Next
        BytesToString = strText
    End Function

    Public Function ResourceToString(ByVal Resource As String) As String
        Dim Assembly1 As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        ' Manifest resource names are the root namespace, a dot and the file name, so Resource
        ' "Help" looks for "ZarukySpace.Help.txt". An unknown name gives a Nothing stream, and
        ' BinaryReader then throws.
        Dim Stream1 As Stream = Assembly1.GetManifestResourceStream("ZarukySpace." & Resource & ".txt")
        Dim Reader1 As BinaryReader = New BinaryReader(Stream1)
        Dim Byte1() As Byte = Reader1.ReadBytes(Stream1.Length)
        Reader1.Close()
        Stream1.Close()
        ResourceToString = BytesToString(Byte1)
    End Function
    Public Function getFirstWord(ByVal Text As String) As String
        ' Only a plain space splits the text: a leading space gives "", and tabs do not count as
        ' separators.
        Dim Space As Integer = Text.IndexOf(" ")
        If Space = -1 Then
            getFirstWord = Text
        Else
            getFirstWord = Text.Substring(0, Space)
        End If
    End Function
    Public Sub proUpdateSecurity(Optional ByVal iZmen As Integer = 0, Optional ByVal iBuild As Integer = 0)
        Dim dZacatek As DateTime = Today 'pasivum nutno dát datum na aktuální rok, aby vysel filtr a z nej se nakonec pricitaly mesice ke Startu Vytvoreno
        Dim sqlNov As System.Data.SqlServerCe.SqlCeDataAdapter
        Dim sqlCmd2 As System.Data.SqlServerCe.SqlCeCommand
        Dim rowSecurity As ceSecurity.SecurityRow
        Dim dsSecurity As ceSecurity
        Dim frL As frmLicense


        Dim iModsStare As Integer = 0
        ' When SdfConn2 is set, its Security row supplies the previous edit count and creation
        ' date. Setting it to Nothing afterwards makes later calls skip this block.
        If Not IsNothing(frmMain.SdfConn2) Then
            dsSecurity = New ceSecurity
            sqlCmd2 = New System.Data.SqlServerCe.SqlCeCommand("SEL", frmMain.SdfConn2)
            sqlCmd2.CommandText = "SELECT * FROM Security"
            sqlNov = New System.Data.SqlServerCe.SqlCeDataAdapter(sqlCmd2)
            sqlNov.Fill(dsSecurity.Security)
            ' Item(0) needs at least one row; an empty Security table throws here.
            rowSecurity = dsSecurity.Security.Item(0)
            iModsStare = rowSecurity.Mods
            dZacatek = rowSecurity.Vytvoreno
            rowSecurity = Nothing
            dsSecurity.Dispose()
            sqlNov.Dispose()
            sqlCmd2.Dispose()
            frmMain.SdfConn2 = Nothing
        End If
        Dim dsSec As New ceSecurity
        ' This is the current database's Security row. Every change below goes to it and is saved
        ' through the same adapter at the end.
        frmMain.AdapterSecurity.Fill(dsSec.Security)
        rowSecurity = dsSec.Security.Item(0)

        ' A Mods of 0 shows the licence dialog, and iZmen then becomes 1 unless the dialog left
        ' Verze at 0. Otherwise the stored Verze replaces the in-memory one, unless either of them
        ' is 4.
        If Verze <> 4 And rowSecurity.Mods = 0 Then 'tady vypadla hodnota z Security
            frL = New frmLicense
            frL.ShowDialog()
            frL.Dispose()
            If Verze <> 0 Then iZmen = 1
        ElseIf Verze <> 4 And rowSecurity.Verze <> 4 Then 'do Verze nacteme posledni ulozenou hodnotu, pokud nemame DEBUG verzi
            Verze = rowSecurity.Verze
        End If

        ' When the requested increase exceeds the stored count, the count read from SdfConn2 is
        ' added as well. With Mods 0, iZmen 1 and iModsStare 30, iZmen becomes 31 and Mods ends at
        ' 31.
        If iZmen > rowSecurity.Mods Then iZmen += iModsStare
        ' A total above one million first resets Mods to Zarukyspace.coMods, so any positive iZmen
        ' then leaves it above that limit.
        If rowSecurity.Mods + iZmen > 1000000 Then rowSecurity.Mods = Zarukyspace.coMods
        rowSecurity.Mods += iZmen

        ' The creation date only moves earlier: it becomes the older of the stored date and
        ' dZacatek, which is today or the date read through SdfConn2.
        If rowSecurity.Vytvoreno > dZacatek Then rowSecurity.Vytvoreno = dZacatek
        rowSecurity.Upraveno = Today
        If iBuild <> 0 Then rowSecurity.Build = iBuild

        'timebomb
        If rowSecurity.Mods > Zarukyspace.coMods Or rowSecurity.Vytvoreno.AddMonths(2) < rowSecurity.Upraveno Or rowSecurity.Vytvoreno.AddDays(-1) > rowSecurity.Upraveno Or rowSecurity.Vytvoreno.AddMonths(2) < Now Then
            TrialRunOut = True
            If Verze = 2 Then
                frmMain.proKontrola(False)
                MessageBox.Show("Vypršela zkušební doba tohoto programu." & NR & NR & _
                "Pokud by jste měli zájem o plnou verzi" & NR & _
                "a jste ochotni přispět malou částkou na vývoj," & NR & _
                "pište na email: podpora@program.example" & NR & NR & _
                "Jinak můžete pokračovat ve freeware verzi," & NR & _
                "na kterou teď bude automaticky přepnuto.", "Záruky - zkušební doba", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                frL = New frmLicense
                frL.ShowDialog()
                frL.Dispose()
            End If
        End If
        If Verze = 0 Then
            MessageBox.Show("Žádná licence nebyla vybrána." & NR & "Program sám nastaví Freeware licenci.", "Záruky - licence", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Verze = 1
        End If
        ' Verze 4 is never stored, so in that case the row keeps its previous licence level.
        If Verze <> 4 Then rowSecurity.Verze = Verze

        rowSecurity = Nothing

        ' Update writes the modified row back; without it the counter and date changes above would
        ' be lost.
        frmMain.AdapterSecurity.Update(dsSec.Security)
        dsSec.Dispose()
    End Sub
    Public Function GetHarddiskSerialNumber(ByVal drv As String) As String
        Try
            drv &= ":"
            ' "C" becomes DeviceID "C:". VolumeSerialNumber belongs to the formatted volume, not
            ' the disk hardware. Any failure, including a missing drive or a Nothing value, falls
            ' through to "".
            Dim Disk As New System.Management.ManagementObject( _
             "Win32_LogicalDisk.DeviceID=""" & drv & """")
            Dim Prop As PropertyData = _
             Disk.Properties("VolumeSerialNumber")
            Return Prop.Value.ToString()
        Catch
        End Try
        Return ""
    End Function
    Public Function RegEmailString() As String
        Dim versionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(Reflection.Assembly.GetExecutingAssembly().Location)
        ' The body is already URL-encoded, with %0A as a line break. It inserts the volume serial
        ' of drive C and the file version as major.minor.build.
        RegEmailString = "mailto:podpora@program.example?subject=Záruky Pro - registrace&body=Obsah tohoto emailu pošlete pouze, pokud již máte nebo si chcete pořídit program Záruky Pro v licenci Donationware.%0A%0AJméno Vaše nebo Společnosti: <doplňte>%0AAdresa/IČO/Ročník (nepovinné): <>%0AVýrobní číslo harddisku: " & GetHarddiskSerialNumber("C") & "%0AVygenerovala verze programu: " & versionInfo.FileMajorPart & "." & versionInfo.FileMinorPart & "." & versionInfo.FileBuildPart & "%0A%0ANa základě výše poskytnutých údajů vám bude později vygenerována registrovaná verze. Pokud chcete používat program na více počítačích, zašlete tento email z každého z nich.%0A%0AS pozdravem%0APetr Svoboda%0Ahttp:\\www.program.example"
    End Function
    ''' <summary>
    ''' Opens a document, a link or a mailto with the system's default program. Mono 6.8 starts
    ''' nothing for those, so under Mono xdg-open gets what Windows' shell would open: a path
    ''' built with "\" written with "/", and a "www." text as an http:// link.
    ''' </summary>
    Public Sub OpenDefault(ByVal Target As String)
        ' The Mono.Runtime type exists only under Mono. Nothing here means another runtime, and
        ' the target goes straight to Process.Start.
        If Type.GetType("Mono.Runtime") Is Nothing Then
            Process.Start(Target)
            Exit Sub
        End If
        If Target.ToLower.StartsWith("www.") Then Target = "http://" & Target
        If IsFile(Target) Then Target = Target.Replace("\", "/")
        ' Mono splits the arguments as a shell does: inside quotes "\" escapes the next "\".
        Process.Start("xdg-open", """" & Target.Replace("\", "\\") & """")
    End Sub

End Module
