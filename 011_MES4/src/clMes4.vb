Imports System.IO

Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Security.Principal
Imports System.Text
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Management
Imports System.Windows
Imports System.Windows.Forms.DataVisualization.Charting
''' <summary>
''' Stateless helpers; each method works only on its arguments.
''' </summary>
Public Class Tools


    ''' <summary>
    ''' Tools
    ''' </summary>
    ''' <remarks>This Class contains some usefull Tools</remarks>

    ' will resize an image to a new width 
    ' maintianing the aspect ratio 
    Public Function PicResizeByWidth(ByVal SourceImage As Image, _
        ByVal NewWidth As Integer) As Image
        ' maintain the aspect ratio of the orignal image 
        Dim NewHeight As Integer = Convert.ToInt32(CDec(NewWidth / SourceImage.Width) * SourceImage.Height)

        ' A 400x300 source resized to width 200 gets height 200 / 400 * 300 = 150. A width of 0
        ' gives height 0, and the Bitmap constructor throws for that size.
        Dim DestinationImage As New Bitmap(NewWidth, NewHeight)

        Using g As Graphics = Graphics.FromImage(DestinationImage)
            ' write the new image 
            g.DrawImage(SourceImage, _
                New Rectangle(0, 0, NewWidth, NewHeight))
        End Using

        ' The caller owns the returned Bitmap and must dispose it. The source image is left
        ' unchanged.
        Return DestinationImage
    End Function

    ' Will resize an image to a specific height 
    ' maintaining the aspect ratio. 
    Public Function PicResizeByHeight(ByVal SourceImage As Image, _
        ByVal NewHeight As Integer) As Image
        ' maintain the aspect ratio of the orignal image 
        Dim NewWidth As Integer = Convert.ToInt32(CDec(NewHeight / SourceImage.Height) * SourceImage.Width)

        ' A 400x300 source resized to height 150 gets width 150 / 300 * 400 = 200.
        Dim DestinationImage As New Bitmap(NewWidth, NewHeight)

        Using g As Graphics = Graphics.FromImage(DestinationImage)
            ' write the new image 
            g.DrawImage(SourceImage, _
                New Rectangle(0, 0, NewWidth, NewHeight))
        End Using

        Return DestinationImage
    End Function

    ''' <summary>
    ''' Loads a part picture; a lost or unreadable picture file gives the default image instead.
    ''' </summary>
    Public Shared Function PictureOrDefault(ByVal FileName As String) As Image
        Try
            Return Image.FromFile(FileName)
        Catch ex As Exception
            Return Image.FromFile("Pictures/Default/empty.png")
        End Try
    End Function

    ''' <summary>
    ''' The first line becomes the column names and every later line becomes a row. All values stay
    ''' strings.
    ''' </summary>
    Public Function csv_to_table(ByVal FileName As String, ByVal Spliter As String) As DataTable
        Dim Temp_DT As New DataTable
        Dim Temp_Line() As String


        ' Encoding.Default is the machine's ANSI code page, so the file must be written in that
        ' same code page.
        Using tmp_datei As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(FileName, System.Text.Encoding.Default)
            ' True until the first line has been consumed as the header.
            Dim columnsAdded As Boolean = True

            ' An empty file returns a table with no columns and no rows.
            While tmp_datei.Peek > -1
                If columnsAdded Then
                    Temp_Line = tmp_datei.ReadLine.Split(Spliter)

                    For count As Integer = 0 To Temp_Line.Count - 1
                        ' A repeated header name throws DuplicateNameException. An empty name gets an
                        ' automatic name such as Column1.
                        Temp_DT.Columns.Add(Temp_Line(count))
                    Next
                    columnsAdded = False

                Else
                    Temp_Line = tmp_datei.ReadLine.Split(Spliter)

                    Dim dr As DataRow = Temp_DT.NewRow
                    ' A line with more fields than there are columns throws ArgumentException. A
                    ' shorter line leaves the remaining columns at their default.
                    dr.ItemArray = Temp_Line
                    Temp_DT.Rows.Add(dr)

                End If

                ' This waits at least 1 ms per line, so a 10,000-line file takes at least ten seconds.
                Thread.Sleep(1)

            End While
        End Using
        Return Temp_DT
    End Function

    ''' <summary>
    ''' Output always uses ';' and a bare CR line end, whatever separator the file was read with.
    ''' Values are written as-is, without quoting.
    ''' </summary>
    Public Function table_to_csv(ByVal DT As DataTable) As String
        Dim result As String = Nothing

        Dim line As String = ""
        For Each column As DataColumn In DT.Columns
            ' The separator precedes every field except the first, so columns A, B, C give
            ' "A;B;C".
            line &= IIf(line <> "", ";", "").ToString
            line &= column.ColumnName
        Next
        ' StreamReader.ReadLine accepts a lone CR, so csv_to_table can read this back when ';' is
        ' passed as the separator.
        result &= line & vbCr


        For Each row As DataRow In DT.Rows
            line = ""
            For Each column As DataColumn In DT.Columns
                line &= IIf(line <> "", ";", "").ToString
                ' DBNull.ToString gives an empty field.
                line &= row(column.ColumnName).ToString
            Next
            result &= line & vbCr
        Next

        Return result
    End Function

End Class
''' <summary>
''' The license is data.bin in the current working directory. Its content must decrypt to this PC's
''' id from getUniquePcId.
''' </summary>
Public Class Key

    ''' <summary>
    ''' Licence DATA
    ''' </summary>
    ''' <remarks>Open a Binary File with a MES4 licence and check validation of Licence</remarks>

    ''' <summary>
    ''' writeLicence
    ''' Schreiben einer Lizenz
    ''' </summary>
    Public Sub WriteLicence(ByVal LicenceKey As String)
        ' BinaryWriter.Write(String) writes a length prefix before the text, and chkActulaLicense
        ' reads it with ReadString, so the two must stay paired. FileMode.Create overwrites an
        ' existing file.
        Dim Schreiber As System.IO.BinaryWriter
        Dim LicenceFile As System.IO.FileStream
        ' Create file stream
        LicenceFile = New System.IO.FileStream("data.bin", System.IO.FileMode.Create, System.IO.FileAccess.Write)

        ' Set a binary writer to our file stream
        Schreiber = New System.IO.BinaryWriter(LicenceFile)

        ' Write the license key
        Schreiber.Write(LicenceKey)

        ' Close the writer
        Schreiber.Close()
    End Sub

    ''' <summary>
    ''' Not used by the license check in this class.
    ''' </summary>
    Public Shared Function GetSID() As String
        ' Create a WindowsIdentity that reflects the current user
        Dim mywindowsmyidentity = WindowsIdentity.GetCurrent
        ' Get the user's SID value
        GetSID = mywindowsmyidentity.User.Value
    End Function

    ''' <summary>
    ''' Processor Id
    ''' </summary>
    ''' <remarks>Get the Serial number of the CPU</remarks>
    Public Function ProcessorId() As String
        ProcessorId = ""

        Try
            ' Using WMI for retrieving the processor information
            Dim searcher As New ManagementObjectSearcher("root\CIMV2", "SELECT * FROM Win32_Processor")

            Dim ID As String = ""
            For Each mo As ManagementObject In searcher.Get()
                ' The first CPU with a non-empty ProcessorId wins.
                If mo("ProcessorId").ToString() <> "" Then
                    ID = mo("ProcessorId")
                    Exit For
                End If
            Next
            ProcessorId = ID

        Catch ex As ManagementException
            ' Only WMI errors are caught. The user sees them and the result is empty.
            MessageBox.Show("An error occurred while querying for WMI data: " & ex.Message)
            ProcessorId = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' MAC-Adresse an diesem PC
    ''' </summary>
    ''' <remarks>läuft!</remarks>
    Public Function MACAdresse() As String
        MACAdresse = String.Empty
        Dim mc As ManagementClass = New ManagementClass("Win32_NetworkAdapterConfiguration")
        Dim moc As ManagementObjectCollection = mc.GetInstances()
        For Each mo As ManagementObject In moc

            ' With several IP-enabled adapters the last one enumerated wins. If there are none,
            ' the result is an empty string.
            If CBool(mo("IPEnabled")) = True Then
                Call mo("IPAddress").ToString()
                MACAdresse = mo("MacAddress").ToString()

            End If
        Next mo

    End Function


    ''' <summary>
    ''' Encrypt License Key
    ''' </summary>
    ''' <returns>decripted String</returns>
    Public Shared Function EncodeLicenseKey(ByVal LicensKey As String) As String
        ' This decrypts: the input is Base64 of a 16-byte IV followed by ciphertext. The key is
        ' the MD5 of this PC's id. Any failure returns Nothing.
        Dim cspRijndael As New RijndaelManaged()
        ' The padding must match the one used to encrypt the license, otherwise decryption fails.
        cspRijndael.Padding = PaddingMode.ANSIX923
        Dim IVZise As Integer = 16
        Dim md5Provider As New MD5CryptoServiceProvider()

        Dim Re As New Key
        Dim MyId = Re.getUniquePcId

        ' MD5 yields 16 bytes, which is a 128-bit key. On another PC the key differs and the
        ' license does not decrypt to that PC's id.
        Dim keyBytes As Byte() = md5Provider.ComputeHash(Encoding.UTF8.GetBytes(MyId))
        Try
            md5Provider.Clear()
            Dim msData As Byte() = Convert.FromBase64String(LicensKey)
            Dim stream As New MemoryStream(msData)
            Dim ivBinary As Byte() = New Byte(15) {}
            ' After this read the stream sits past the IV, so CryptoStream sees only ciphertext.
            stream.Read(ivBinary, 0, IVZise)
            cspRijndael.IV = ivBinary
            cspRijndael.Key = keyBytes
            Dim csDecrypt As New CryptoStream(stream, cspRijndael.CreateDecryptor(), CryptoStreamMode.Read)
            ' New Byte(n) allocates n + 1 bytes. A 64-byte input gives 48 ciphertext bytes and a
            ' 49-byte buffer. len holds the count actually decrypted.
            Dim dataBinary As Byte() = New Byte(stream.Length - IVZise) {}
            Dim len As Integer = csDecrypt.Read(dataBinary, 0, dataBinary.Length)

            EncodeLicenseKey = Encoding.UTF8.GetString(dataBinary, 0, len)

            csDecrypt.Close()
            cspRijndael.Clear()
        Catch e As Exception
            EncodeLicenseKey = Nothing
        End Try

    End Function
    ''' <summary>
    ''' A changed drive size, OS version, memory size or BIOS maker yields a new id, and an existing
    ''' license no longer matches.
    ''' </summary>
    Public Function getUniquePcId() As String
        GetProcessorId()

        Return GetHash()

    End Function

    Public Shared Function GetProcessorId() As String
        Dim procId = ""
        Dim query As SelectQuery = New SelectQuery("Win32_processor")
        Dim search As ManagementObjectSearcher = New ManagementObjectSearcher(query)
        Dim info As ManagementObject

        For Each info In search.Get()
            procId = info("processorId").ToString()
        Next

        Return procId
    End Function

    Public Function GetHash() As String
        ' Each part is the hex of a 32-bit hash, 1 to 8 digits. For example, -1 gives FFFFFFFF.
        Dim ConcatValue As String = ""

        'Add all values to the String
        ConcatValue &= Hex(My.Computer.FileSystem.GetDriveInfo(Environ("SYSTEMDRIVE")).TotalSize.GetHashCode())
        ConcatValue &= Hex(My.Computer.Info.OSFullName.GetHashCode)
        ConcatValue &= Hex(My.Computer.Info.OSPlatform.GetHashCode)
        ConcatValue &= Hex(My.Computer.Info.OSVersion.GetHashCode)
        ConcatValue &= Hex(My.Computer.Info.TotalPhysicalMemory.GetHashCode)
        ConcatValue &= Hex(Environ("PROCESSOR_ARCHITECTURE").GetHashCode)
        ConcatValue &= Hex(Environ("SYSTEMROOT").GetHashCode)
        ConcatValue &= Hex(Environ("NUMBER_OF_PROCESSORS").GetHashCode)
        ' A missing key or value here throws; chkActulaLicense then returns False.
        ConcatValue &= Hex(My.Computer.Registry.LocalMachine.OpenSubKey("HARDWARE\DESCRIPTION\System\CentralProcessor\0\").GetValue("~MHZ").GetHashCode)
        ConcatValue &= Hex(My.Computer.Registry.LocalMachine.OpenSubKey("HARDWARE\DESCRIPTION\System\BIOS\").GetValue("SystemManufacturer").GetHashCode)


        'Use another Hex on the string to have integers and chars
        Return LCase(ConcatValue & Hex(ConcatValue.GetHashCode))
    End Function

    ''' <summary>
    ''' The comparison is exact and case-sensitive under Option Compare Binary, and GetHash returns
    ''' lower case. A missing or undecryptable file gives False.
    ''' </summary>
    Public Function chkActulaLicense() As Boolean
        Try
            ' A machine id that cannot be computed here fails the check like any invalid licence.
            Dim UniquePcId As String = getUniquePcId()
            'Open Licensfile
            Dim fs As New FileStream("data.bin", FileMode.Open)
            ' Disposing the reader also closes fs.
            Using reader As New BinaryReader(fs)
                If Key.EncodeLicenseKey(reader.ReadString()) = UniquePcId Then
                    Return True
                Else
                    Return False
                End If

            End Using

        Catch ex As Exception
            Return False
        End Try
    End Function


End Class
Public Class clMessage
    Public Sub WriteMessage(ByVal ResourceId As Integer, ByVal Text As String, ByVal MLevel As Integer)
        Dim Mes As New Main.strMessage
        Mes.ResourceID = ResourceId
        Mes.Data = Text
        Mes.MLevel = MLevel
        Dim args As New EventArgs
        Call Main.newMessage(Me, args, Mes)
    End Sub
End Class
