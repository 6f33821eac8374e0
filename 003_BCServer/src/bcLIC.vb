' Validates a registration code by decrypting it with a Blowfish-style 64-bit block cipher and
' returning the number found in the plaintext; the cipher is keyed from the user name,
' organisation name, a licence count and a version tag. ChkEval builds the key text and passes the
' hex code to DecryptString2, which turns the hex into bytes through DeHex. DecryptByte then
' applies the key through the Key setter and undoes the chained block encryption with
' DecryptBlock, F, GetWord and PutWord. The P-box and S-box tables are Shared: the constructor
' reloads them on every New and the Key setter rewrites them in place, so a key must be applied
' after construction and before any block is processed. The hex helpers share one growable byte
' buffer through Reset, Append and Gdata, and EncryptString2 with EncryptByte produces the byte
' layout that DecryptByte checks.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
''' <summary>
''' Each instance keeps its own key text and hex buffer, but the cipher tables are Shared, so all
''' instances read and write the same P and S arrays.
''' </summary>
Public Class bcLic
    Private Const m_cstrThisClassName As String = "clsCipher"
    ''' <summary>
    ''' Used as the Source of every error this class re-raises, so callers see failures from the hex
    ''' helpers and the cipher as coming from this component.
    ''' </summary>
    Private Const m_cstrCAPTION As String = "bcLic.dll"

    ''' <summary>
    ''' Decodes intLength bytes starting at intStartIndex under code page 1252, a single-byte
    ''' encoding, so each byte becomes exactly one character; the result replaces whatever strDest
    ''' held, which is how Gdata swaps its Space placeholder for the buffer contents.
    ''' </summary>
    Private Sub copyMemoryBtToStr(ByRef btSource() As Byte, ByRef strDest As String, ByVal intStartIndex As Integer, ByVal intLength As Integer)
        'Copia um Byte para uma String
        Try
            strDest = System.Text.Encoding.GetEncoding(1252).GetString(btSource, intStartIndex, intLength)
        Catch ex As Exception
            ' Inside a Catch block VB fills the Err object from the caught exception, so this
            ' re-raises the same number and description with the class caption as Source; most
            ' members here end the same way, and ChkEval is where such errors are finally turned
            ' into -1.
            Err.Raise(Err.Number, m_cstrCAPTION, Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Encodes the whole string under code page 1252 and copies only intLength bytes of the result
    ''' into btDest at intStartIndex; btDest must already have room for them, and a string that
    ''' encodes to fewer than intLength bytes makes BlockCopy raise.
    ''' </summary>
    Private Sub copyMemoryStrToBt(ByRef strSource As String, ByRef btDest() As Byte, ByVal intStartIndex As Integer, ByVal intLength As Integer)
        'Copia uma string para um byte
        Try
            Dim btTmpbyte() As Byte
            ' With code page 1252 one character gives one byte, so Append can treat the string
            ' length as a byte count.
            btTmpbyte = System.Text.Encoding.GetEncoding(1252).GetBytes(strSource)
            System.Buffer.BlockCopy(btTmpbyte, 0, btDest, intStartIndex, intLength)
        Catch ex As Exception
            Err.Raise(Err.Number, m_cstrCAPTION, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' ChkEval compares its first argument with this value and returns -1 without touching the
    ''' registration code unless they are exactly equal.
    ''' </summary>
    Private Const lngChkSum As Long = -1073741822
    ''' <summary>
    ''' Sixteen rounds means the P-box needs rounds + 2 = 18 entries (indices 0 to 17), and the
    ''' block loops run rounds \ 2 = 8 times, each pass doing two rounds.
    ''' </summary>
    Private Const m_bytRounds As Byte = 16
    ''' <summary>
    ''' Last key text applied by this instance; the Key setter compares against it so that repeating
    ''' the same key skips the full key schedule.
    ''' </summary>
    Private m_strKeyValue As String
    ''' <summary>
    ''' Chooses the addition path inside F; the constructor sets it False and no member of this
    ''' class sets it True, so F takes the UnsignedAdd branch.
    ''' </summary>
    Private Shared m_blnRunningCompiled As Boolean

    ''' <summary>
    ''' Eighteen subkeys held as Long values in the signed 32-bit range; Shared, so the constructor
    ''' and the Key setter of any instance change them for every instance.
    ''' </summary>
    Private Shared m_lngPBox(m_bytRounds + 1) As Long
    ''' <summary>
    ''' Four substitution boxes of 256 entries each, indexed (box, byte value); F looks one entry up
    ''' in each box per call.
    ''' </summary>
    Private Shared m_lngSBox(3, 255) As Long

    ''' <summary>
    ''' Working buffer for EnHex and DeHex; Append writes into it, Gdata reads it back and Reset
    ''' clears it, so one conversion must finish before another starts.
    ''' </summary>
    Private m_bytArray() As Byte
    ''' <summary>
    ''' Count of bytes written so far, which is also the next write position and the length Gdata
    ''' returns.
    ''' </summary>
    Private m_lngHiByte As Long
    ''' <summary>
    ''' Highest valid index of m_bytArray; Reset sets it to 1024, so a fresh buffer has 1025
    ''' elements.
    ''' </summary>
    Private m_lngHiBound As Long
    Private m_lngPrevLocale As Long

    ''' <summary>
    ''' Returns the number decoded from strRegCode, or -1 when the check value differs, the code has
    ''' the wrong length, or any step of decoding, decryption or the size check fails. The key text
    ''' is built from the uppercased names, the count and a version tag, so the result only makes
    ''' sense when every part matches what the code was built from.
    ''' </summary>
    Public Function ChkEval(ByVal lngVALID As Long, ByVal strUN As String, ByVal strON As String, ByVal sngLCount As Single, ByVal strRegCode As String, Optional ByVal strVersion As String = "2.0") As Long

        Dim strVer As String

        Try
            ' Starting at -1 means every path that fails a check, including a wrong-length code,
            ' falls through with -1.
            ChkEval = -1
            If lngChkSum = lngVALID Then
                ' The default version "2.0" uses the tag "BC2" and leaves name, count and code
                ' untouched, so for this version the code itself must be exactly 32 characters.
                If strVersion = "2.0" Then
                    strVer = "BC2"
                Else
                    ' Any other version builds the tag from the version text, clears the user
                    ' name, divides the count by 13 and drops the first four characters of the
                    ' code. Example: version "3.2.5700", count 26 and a 36-character code give tag
                    ' "BC3.2.5700", count 2 and the last 32 characters uppercased.
                    strVer = "BC" & strVersion
                    ' UCase of Nothing gives an empty string further down, so for these versions
                    ' the user name adds nothing to the key text.
                    strUN = Nothing
                    sngLCount = sngLCount / 13
                    strRegCode = UCase(Mid(strRegCode, 5))
                End If
                ' Thirty-two hex digits decode to 16 bytes, which is two cipher blocks: 12 header
                ' bytes and at most 4 data bytes. The decoded value therefore has at most four
                ' characters, and any other code length returns -1.
                If Len(strRegCode) = 32 Then
                    ' Uppercasing both names makes the match ignore the case the user typed them
                    ' in.
                    strUN = UCase(strUN)
                    strON = UCase(strON)
                    ' The branches differ only in the order in which name, organisation, tag and
                    ' count are joined. Any change in order, case or the string form of the count
                    ' gives a different key schedule, and the decrypted bytes then almost never
                    ' pass the size check in DecryptByte.
                    If strVer = "BC3.1.5601" Then
                        ' The Single count is joined in its string form under the current culture,
                        ' for example 26 / 13 gives "2". Val reads the leading numeric characters
                        ' of the decrypted text, so "15" gives 15 and text with no leading digits
                        ' gives 0.
                        ChkEval = Val(DecryptString2(strRegCode, strUN & strON & sngLCount & strVer, True))
                    ElseIf strVer = "BC3.1.5602" Then
                        ChkEval = Val(DecryptString2(strRegCode, strUN & strON & sngLCount & strVer, True))
                    ElseIf strVer = "BC3.2.5700" Then
                        ' This version puts the tag before the count, the reverse of the two
                        ' versions above.
                        ChkEval = Val(DecryptString2(strRegCode, strUN & strON & strVer & sngLCount, True))
                    ElseIf strVer = "BC3.3.1100" Then
                        ' Only this version lengthens its tag, with ".10", before the name,
                        ' organisation, tag, count order is applied.
                        strVer = strVer & ".10"
                        ChkEval = Val(DecryptString2(strRegCode, strUN & strON & strVer & sngLCount, True))
                    Else
                        ' Every remaining version, "BC2" included, puts the tag first, then name,
                        ' organisation and count.
                        ChkEval = Val(DecryptString2(strRegCode, strVer & strUN & strON & sngLCount, True))
                    End If
                End If
            End If
        Catch ex As Exception
            ' Errors raised by DeHex, DecryptByte or the size check all end here, so the caller
            ' cannot tell an invalid code from an internal failure; both return -1.
            ChkEval = -1
        End Try
    End Function

    ''' <summary>
    ''' Encodes the text under code page 1252 and encrypts it in place with EncryptByte, which
    ''' lengthens the array by the 12-byte header and the padding. It returns either two hex digits
    ''' per byte or the raw bytes as a 1252 string. InHex defaults to True here, while
    ''' DecryptString2 defaults to False.
    ''' </summary>
    Private Function EncryptString2(ByRef strText As String, Optional ByRef strKey As String = Nothing, Optional ByVal InHex As Boolean = True) As String
        Try
            Dim bytArray() As Byte

            bytArray = System.Text.Encoding.GetEncoding(1252).GetBytes(strText)
            EncryptByte(bytArray, strKey)
            If InHex Then
                EncryptString2 = EnHex(System.Text.Encoding.GetEncoding(1252).GetString(bytArray))
            Else
                EncryptString2 = System.Text.Encoding.GetEncoding(1252).GetString(bytArray)
            End If
        Catch ex As Exception
            Err.Raise(Err.Number, m_cstrCAPTION, Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Inverse of EncryptString2. With blnInHex set, the hex text is first turned into raw
    ''' characters; strText is ByRef, so the caller's variable then holds the decoded text. An empty
    ''' strKey leaves the current shared tables as they are.
    ''' </summary>
    Private Function DecryptString2(ByRef strText As String, Optional ByRef strKey As String = "", Optional ByVal blnInHex As Boolean = False) As String
        Try
            If blnInHex Then
                strText = DeHex(strText)
            End If
            Dim bytArray() As Byte
            ' Code page 1252 maps each decoded character back to the single byte value DeHex
            ' produced for it, so the ciphertext bytes pass through the string unchanged.
            bytArray = System.Text.Encoding.GetEncoding(1252).GetBytes(strText)
            ' DecryptByte strips the header and padding and shrinks the array to the data length,
            ' so only the original text is decoded on the next line.
            DecryptByte(bytArray, strKey)
            DecryptString2 = System.Text.Encoding.GetEncoding(1252).GetString(bytArray)
        Catch ex As Exception
            Err.Raise(Err.Number, m_cstrCAPTION, Err.Description)
        End Try
    End Function
    ''' <summary>
    ''' Writes lngN bytes of strData at position m_lngHiByte. A length of 0 or an omitted length
    ''' means the whole string. When the write would pass m_lngHiBound, the buffer grows by one
    ''' 1024-byte step before copying.
    ''' </summary>
    Private Sub Append(ByRef strData As String, Optional ByVal lngLength As Long = Nothing)
        Try
            Dim lngN As Long
            If lngLength > 0 Then
                lngN = lngLength
            Else
                lngN = Len(strData)
            End If
            ' Example: after 512 two-character appends m_lngHiByte is 1024; the next append sees 2
            ' + 1024 = 1026 > 1024 and raises the bound to 2048.
            If (lngN + m_lngHiByte) > m_lngHiBound Then
                m_lngHiBound = m_lngHiBound + 1024
                ' Preserve keeps the bytes already written, which Gdata must still return.
                ReDim Preserve m_bytArray(m_lngHiBound)
            End If
            copyMemoryStrToBt(strData, m_bytArray, m_lngHiByte, lngN)
            ' Advancing the position after the copy keeps m_lngHiByte equal to the number of valid
            ' bytes.
            m_lngHiByte = m_lngHiByte + lngN
        Catch ex As Exception
            Err.Raise(Err.Number, m_cstrCAPTION, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Pins objSource with a GCHandle, takes the address of its data and releases the handle before
    ''' returning that address; the block helpers pass it to Marshal.Copy and Marshal.ReadInt32 to
    ''' move four raw bytes into or out of a Long.
    ''' </summary>
    Private Shared Function VarPtr(ByRef objSource As Object) As IntPtr
        'Get a object pointer.
        Try
            Dim tmpGHandle As GCHandle = GCHandle.Alloc(objSource, GCHandleType.Pinned)
            VarPtr = tmpGHandle.AddrOfPinnedObject
            tmpGHandle.Free()
        Catch ex As Exception
            Err.Raise(Err.Number, m_cstrCAPTION, Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Returns the first m_lngHiByte bytes of the shared buffer as a code page 1252 string; Space
    ''' only gives the variable an initial value before copyMemoryBtToStr replaces it, and an empty
    ''' buffer yields an empty string.
    ''' </summary>
    Private ReadOnly Property Gdata() As String
        Get
            Try
                Gdata = Space(m_lngHiByte)
                copyMemoryBtToStr(m_bytArray, Gdata, 0, m_lngHiByte)
            Catch ex As Exception
                Err.Raise(Err.Number, m_cstrCAPTION, Err.Description)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Sets the write position back to 0 and allocates a new 1025-element buffer, dropping earlier
    ''' content; EnHex and DeHex call it before a conversion and again after reading the result.
    ''' </summary>
    Private Sub Reset()
        Try
            m_lngHiByte = 0
            m_lngHiBound = 1024
            ReDim m_bytArray(m_lngHiBound)
        Catch ex As Exception
            Err.Raise(Err.Number, m_cstrCAPTION, Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' Loads the fixed starting values of the Shared P and S tables. Because they are Shared,
    ''' constructing any instance replaces whatever key schedule an earlier Key set left in them. A
    ''' new instance's key text starts as Nothing, so its first non-empty key always runs the full
    ''' schedule.
    ''' </summary>
    Public Sub New()
        With Me
            Try
                'Raw numbers, as specified by Bruce Schneier.  Do not alter.
                m_blnRunningCompiled = False

                ' The 18 P-box entries at indices 0 to 17, stored as signed 32-bit values; the Key
                ' setter XORs key material into exactly these entries.
                m_lngPBox(0) = 608135816
                m_lngPBox(1) = -2052912941
                m_lngPBox(2) = 320440878
                m_lngPBox(3) = 57701188
                m_lngPBox(4) = -1542899678
                m_lngPBox(5) = 698298832
                m_lngPBox(6) = 137296536
                m_lngPBox(7) = -330404727
                m_lngPBox(8) = 1160258022
                m_lngPBox(9) = 953160567
                m_lngPBox(10) = -1101764913
                m_lngPBox(11) = 887688300
                m_lngPBox(12) = -1062458953
                m_lngPBox(13) = -914599715
                m_lngPBox(14) = 1065670069
                m_lngPBox(15) = -1253635817
                m_lngPBox(16) = -1843997223
                m_lngPBox(17) = -1988494565

                ' S-box entries are written in (box, index) order, four boxes per index value from
                ' 0 to 255, so every one of the 1024 entries is set before any block is processed.
                m_lngSBox(0, 0) = -785314906
                m_lngSBox(1, 0) = -1730169428
                m_lngSBox(2, 0) = 805139163
                m_lngSBox(3, 0) = -803545161
                m_lngSBox(0, 1) = -1193168915
                m_lngSBox(1, 1) = 1780907670
                m_lngSBox(2, 1) = -1166241723
                m_lngSBox(3, 1) = -248741991
                m_lngSBox(0, 2) = 614570311
                m_lngSBox(1, 2) = -1282315017
                m_lngSBox(2, 2) = 134345442
                m_lngSBox(3, 2) = -2054226922
                m_lngSBox(0, 3) = 1667834072
                m_lngSBox(1, 3) = 1901547113
                m_lngSBox(2, 3) = -1537671517
                m_lngSBox(3, 3) = -191677058
                m_lngSBox(0, 4) = 227898511
                m_lngSBox(1, 4) = 1921955416
                m_lngSBox(2, 4) = 1904987480
                m_lngSBox(3, 4) = -2112533778
                m_lngSBox(0, 5) = 2069144605
                m_lngSBox(1, 5) = -1034266187
                m_lngSBox(2, 5) = -1674521287
                m_lngSBox(3, 5) = 720527379
                m_lngSBox(0, 6) = -976113629
                m_lngSBox(1, 6) = 677414384
                m_lngSBox(2, 6) = -901678824
                m_lngSBox(3, 6) = -1193592593
                m_lngSBox(0, 7) = -1904616272
                m_lngSBox(1, 7) = 1614419982
                m_lngSBox(2, 7) = 1822297739
                m_lngSBox(3, 7) = -1340175810
                m_lngSBox(0, 8) = -686458943
                m_lngSBox(1, 8) = -1120842969
                m_lngSBox(2, 8) = 2024746970
                m_lngSBox(3, 8) = 1432378464
                m_lngSBox(0, 9) = -430627341
                m_lngSBox(1, 9) = -1437226092
                m_lngSBox(2, 9) = 1464375394
                m_lngSBox(3, 9) = 1676153920
                m_lngSBox(0, 10) = 1439316330
                m_lngSBox(1, 10) = 715854006
                m_lngSBox(2, 10) = -1261675468
                m_lngSBox(3, 10) = 289532110
                m_lngSBox(0, 11) = -1588296017
                m_lngSBox(1, 11) = 2087905683
                m_lngSBox(2, 11) = -1276242927
                m_lngSBox(3, 11) = 1668267050
                m_lngSBox(0, 12) = 732546397
                m_lngSBox(1, 12) = 1947742710
                m_lngSBox(2, 12) = -832815594
                m_lngSBox(3, 12) = -1685613794
                m_lngSBox(0, 13) = -1344882125
                m_lngSBox(1, 13) = 1814351708
                m_lngSBox(2, 13) = 2050118529
                m_lngSBox(3, 13) = 680887927
                m_lngSBox(0, 14) = 999245976
                m_lngSBox(1, 14) = 1800124847
                m_lngSBox(2, 14) = -994056165
                m_lngSBox(3, 14) = 1713906067
                m_lngSBox(0, 15) = 1641548236
                m_lngSBox(1, 15) = -81679983
                m_lngSBox(2, 15) = 1216130144
                m_lngSBox(3, 15) = 1575780402
                m_lngSBox(0, 16) = -276538019
                m_lngSBox(1, 16) = -377129551
                m_lngSBox(2, 16) = -601480446
                m_lngSBox(3, 16) = -345695352
                m_lngSBox(0, 17) = 596196993
                m_lngSBox(1, 17) = -745100091
                m_lngSBox(2, 17) = 258830323
                m_lngSBox(3, 17) = -2081144263
                m_lngSBox(0, 18) = 772490370
                m_lngSBox(1, 18) = -1534844924
                m_lngSBox(2, 18) = 1774776394
                m_lngSBox(3, 18) = -1642095778
                m_lngSBox(0, 19) = 566650946
                m_lngSBox(1, 19) = -152474470
                m_lngSBox(2, 19) = 1728879713
                m_lngSBox(3, 19) = -1412200208
                m_lngSBox(0, 20) = 1783734482
                m_lngSBox(1, 20) = -665571480
                m_lngSBox(2, 20) = -1777359064
                m_lngSBox(3, 20) = -1420741725
                m_lngSBox(0, 21) = 1861159788
                m_lngSBox(1, 21) = 326777828
                m_lngSBox(2, 21) = -1170476976
                m_lngSBox(3, 21) = 2130389656
                m_lngSBox(0, 22) = -1578015459
                m_lngSBox(1, 22) = 967770486
                m_lngSBox(2, 22) = 1724537150
                m_lngSBox(3, 22) = -2109534584
                m_lngSBox(0, 23) = -1930525159
                m_lngSBox(1, 23) = 1164943284
                m_lngSBox(2, 23) = 2105845187
                m_lngSBox(3, 23) = 998989502
                m_lngSBox(0, 24) = -529566248
                m_lngSBox(1, 24) = -2050940813
                m_lngSBox(2, 24) = 1075463327
                m_lngSBox(3, 24) = 1455516326
                m_lngSBox(0, 25) = 1322494562
                m_lngSBox(1, 25) = 910128902
                m_lngSBox(2, 25) = 469688178
                m_lngSBox(3, 25) = 1117454909
                m_lngSBox(0, 26) = 936433444
                m_lngSBox(1, 26) = -804646328
                m_lngSBox(2, 26) = -619713837
                m_lngSBox(3, 26) = 1240580251
                m_lngSBox(0, 27) = 122909385
                m_lngSBox(1, 27) = -2137449605
                m_lngSBox(2, 27) = 634681816
                m_lngSBox(3, 27) = -152510729
                m_lngSBox(0, 28) = -469872614
                m_lngSBox(1, 28) = -1233564613
                m_lngSBox(2, 28) = -1754472259
                m_lngSBox(3, 28) = 79693498
                m_lngSBox(0, 29) = -1045868618
                m_lngSBox(1, 29) = 1084186820
                m_lngSBox(2, 29) = 1583128258
                m_lngSBox(3, 29) = 426386531
                m_lngSBox(0, 30) = 1761308591
                m_lngSBox(1, 30) = 1047286709
                m_lngSBox(2, 30) = 322548459
                m_lngSBox(3, 30) = 995290223
                m_lngSBox(0, 31) = 1845252383
                m_lngSBox(1, 31) = -1691314900
                m_lngSBox(2, 31) = -863943356
                m_lngSBox(3, 31) = -1352745719
                m_lngSBox(0, 32) = -1092366332
                m_lngSBox(1, 32) = -567063811
                m_lngSBox(2, 32) = 1712269319
                m_lngSBox(3, 32) = 422464435
                m_lngSBox(0, 33) = -1060394921
                m_lngSBox(1, 33) = 1170764815
                m_lngSBox(2, 33) = -771006663
                m_lngSBox(3, 33) = -1177289765
                m_lngSBox(0, 34) = 1434042557
                m_lngSBox(1, 34) = 442511882
                m_lngSBox(2, 34) = -694091578
                m_lngSBox(3, 34) = 1076654713
                m_lngSBox(0, 35) = 1738483198
                m_lngSBox(1, 35) = -81812532
                m_lngSBox(2, 35) = -1901729288
                m_lngSBox(3, 35) = -617471240
                m_lngSBox(0, 36) = 1014306527
                m_lngSBox(1, 36) = -43947243
                m_lngSBox(2, 36) = 793779912
                m_lngSBox(3, 36) = -1392160085
                m_lngSBox(0, 37) = 842905082
                m_lngSBox(1, 37) = -48003232
                m_lngSBox(2, 37) = 1395751752
                m_lngSBox(3, 37) = 1040244610
                m_lngSBox(0, 38) = -1638115397
                m_lngSBox(1, 38) = -898659168
                m_lngSBox(2, 38) = 445077038
                m_lngSBox(3, 38) = -552113701
                m_lngSBox(0, 39) = -717051658
                m_lngSBox(1, 39) = 679411651
                m_lngSBox(2, 39) = -1402522938
                m_lngSBox(3, 39) = -1940957837
                m_lngSBox(0, 40) = 1767581616
                m_lngSBox(1, 40) = -1144366904
                m_lngSBox(2, 40) = -503340195
                m_lngSBox(3, 40) = -1192226400
                m_lngSBox(0, 41) = 284835224
                m_lngSBox(1, 41) = -48135240
                m_lngSBox(2, 41) = 1258075500
                m_lngSBox(3, 41) = 768725851
                m_lngSBox(0, 42) = -1705778055
                m_lngSBox(1, 42) = -1225243291
                m_lngSBox(2, 42) = -762426948
                m_lngSBox(3, 42) = 1274779536
                m_lngSBox(0, 43) = -505548070
                m_lngSBox(1, 43) = -1530167757
                m_lngSBox(2, 43) = 1660621633
                m_lngSBox(3, 43) = -823867672
                m_lngSBox(0, 44) = -283063590
                m_lngSBox(1, 44) = 913787905
                m_lngSBox(2, 44) = -797008130
                m_lngSBox(3, 44) = 737222580
                m_lngSBox(0, 45) = -1780753843
                m_lngSBox(1, 45) = -1366257256
                m_lngSBox(2, 45) = -357724559
                m_lngSBox(3, 45) = 1804850592
                m_lngSBox(0, 46) = -795946544
                m_lngSBox(1, 46) = -1345903136
                m_lngSBox(2, 46) = -1908647121
                m_lngSBox(3, 46) = -1904896841
                m_lngSBox(0, 47) = -1879645445
                m_lngSBox(1, 47) = -233690268
                m_lngSBox(2, 47) = -2004305902
                m_lngSBox(3, 47) = -1878134756
                m_lngSBox(0, 48) = 1336762016
                m_lngSBox(1, 48) = 1754252060
                m_lngSBox(2, 48) = -774901359
                m_lngSBox(3, 48) = -1280786003
                m_lngSBox(0, 49) = 791618072
                m_lngSBox(1, 49) = -1106372745
                m_lngSBox(2, 49) = -361419266
                m_lngSBox(3, 49) = -1962795103
                m_lngSBox(0, 50) = -442446833
                m_lngSBox(1, 50) = -1250986776
                m_lngSBox(2, 50) = 413987798
                m_lngSBox(3, 50) = -829824359
                m_lngSBox(0, 51) = -1264037920
                m_lngSBox(1, 51) = -49028937
                m_lngSBox(2, 51) = 2093235073
                m_lngSBox(3, 51) = -760370983
                m_lngSBox(0, 52) = 375366246
                m_lngSBox(1, 52) = -2137688315
                m_lngSBox(2, 52) = -1815317740
                m_lngSBox(3, 52) = 555357303
                m_lngSBox(0, 53) = -424861595
                m_lngSBox(1, 53) = 2008414854
                m_lngSBox(2, 53) = -950779147
                m_lngSBox(3, 53) = -73583153
                m_lngSBox(0, 54) = -338841844
                m_lngSBox(1, 54) = 2067696032
                m_lngSBox(2, 54) = -700376109
                m_lngSBox(3, 54) = -1373733303
                m_lngSBox(0, 55) = 2428461
                m_lngSBox(1, 55) = 544322398
                m_lngSBox(2, 55) = 577241275
                m_lngSBox(3, 55) = 1471733935
                m_lngSBox(0, 56) = 610547355
                m_lngSBox(1, 56) = -267798242
                m_lngSBox(2, 56) = 1432588573
                m_lngSBox(3, 56) = 1507829418
                m_lngSBox(0, 57) = 2025931657
                m_lngSBox(1, 57) = -648391809
                m_lngSBox(2, 57) = 545086370
                m_lngSBox(3, 57) = 48609733
                m_lngSBox(0, 58) = -2094660746
                m_lngSBox(1, 58) = 1653985193
                m_lngSBox(2, 58) = 298326376
                m_lngSBox(3, 58) = 1316178497
                m_lngSBox(0, 59) = -1287180854
                m_lngSBox(1, 59) = 2064951626
                m_lngSBox(2, 59) = 458293330
                m_lngSBox(3, 59) = -1705826027
                m_lngSBox(0, 60) = -703637697
                m_lngSBox(1, 60) = -1130641692
                m_lngSBox(2, 60) = 727753846
                m_lngSBox(3, 60) = -2115603456
                m_lngSBox(0, 61) = 146436021
                m_lngSBox(1, 61) = 1461446943
                m_lngSBox(2, 61) = -224990101
                m_lngSBox(3, 61) = 705550613
                m_lngSBox(0, 62) = -1235000031
                m_lngSBox(1, 62) = -407242314
                m_lngSBox(2, 62) = -13368018
                m_lngSBox(3, 62) = -981117340
                m_lngSBox(0, 63) = 1404054877
                m_lngSBox(1, 63) = -1449160799
                m_lngSBox(2, 63) = 146425753
                m_lngSBox(3, 63) = 1854211946
                m_lngSBox(0, 64) = 1266315497
                m_lngSBox(1, 64) = -1246549692
                m_lngSBox(2, 64) = -613086930
                m_lngSBox(3, 64) = -1004984797
                m_lngSBox(0, 65) = -1385257296
                m_lngSBox(1, 65) = 1235738493
                m_lngSBox(2, 65) = -1662099272
                m_lngSBox(3, 65) = -1880247706
                m_lngSBox(0, 66) = -324367247
                m_lngSBox(1, 66) = 1771706367
                m_lngSBox(2, 66) = 1449415276
                m_lngSBox(3, 66) = -1028546847
                m_lngSBox(0, 67) = 422970021
                m_lngSBox(1, 67) = 1963543593
                m_lngSBox(2, 67) = -1604775104
                m_lngSBox(3, 67) = -468174274
                m_lngSBox(0, 68) = 1062508698
                m_lngSBox(1, 68) = 1531092325
                m_lngSBox(2, 68) = 1804592342
                m_lngSBox(3, 68) = -1711849514
                m_lngSBox(0, 69) = -1580033017
                m_lngSBox(1, 69) = -269995787
                m_lngSBox(2, 69) = 1294809318
                m_lngSBox(3, 69) = -265986623
                m_lngSBox(0, 70) = 1289560198
                m_lngSBox(1, 70) = -2072974554
                m_lngSBox(2, 70) = 1669523910
                m_lngSBox(3, 70) = 35572830
                m_lngSBox(0, 71) = 157838143
                m_lngSBox(1, 71) = 1052438473
                m_lngSBox(2, 71) = 1016535060
                m_lngSBox(3, 71) = 1802137761
                m_lngSBox(0, 72) = 1753167236
                m_lngSBox(1, 72) = 1386275462
                m_lngSBox(2, 72) = -1214491899
                m_lngSBox(3, 72) = -1437595849
                m_lngSBox(0, 73) = 1040679964
                m_lngSBox(1, 73) = 2145300060
                m_lngSBox(2, 73) = -1904392980
                m_lngSBox(3, 73) = 1461121720
                m_lngSBox(0, 74) = -1338320329
                m_lngSBox(1, 74) = -263189491
                m_lngSBox(2, 74) = -266592508
                m_lngSBox(3, 74) = 33600511
                m_lngSBox(0, 75) = -1374882534
                m_lngSBox(1, 75) = 1018524850
                m_lngSBox(2, 75) = 629373528
                m_lngSBox(3, 75) = -603381315
                m_lngSBox(0, 76) = -779021319
                m_lngSBox(1, 76) = 2091462646
                m_lngSBox(2, 76) = -1808644237
                m_lngSBox(3, 76) = 586499841
                m_lngSBox(0, 77) = 988145025
                m_lngSBox(1, 77) = 935516892
                m_lngSBox(2, 77) = -927631820
                m_lngSBox(3, 77) = -1695294041
                m_lngSBox(0, 78) = -1455136442
                m_lngSBox(1, 78) = 265290510
                m_lngSBox(2, 78) = -322386114
                m_lngSBox(3, 78) = -1535828415
                m_lngSBox(0, 79) = -499593831
                m_lngSBox(1, 79) = 1005194799
                m_lngSBox(2, 79) = 847297441
                m_lngSBox(3, 79) = 406762289
                m_lngSBox(0, 80) = 1314163512
                m_lngSBox(1, 80) = 1332590856
                m_lngSBox(2, 80) = 1866599683
                m_lngSBox(3, 80) = -167115585
                m_lngSBox(0, 81) = 750260880
                m_lngSBox(1, 81) = 613907577
                m_lngSBox(2, 81) = 1450815602
                m_lngSBox(3, 81) = -1129346641
                m_lngSBox(0, 82) = -560302305
                m_lngSBox(1, 82) = -644675568
                m_lngSBox(2, 82) = -1282691566
                m_lngSBox(3, 82) = -590397650
                m_lngSBox(0, 83) = 1427272223
                m_lngSBox(1, 83) = 778793252
                m_lngSBox(2, 83) = 1343938022
                m_lngSBox(3, 83) = -1618686585
                m_lngSBox(0, 84) = 2052605720
                m_lngSBox(1, 84) = 1946737175
                m_lngSBox(2, 84) = -1130390852
                m_lngSBox(3, 84) = -380928628
                m_lngSBox(0, 85) = -327488454
                m_lngSBox(1, 85) = -612033030
                m_lngSBox(2, 85) = 1661551462
                m_lngSBox(3, 85) = -1000029230
                m_lngSBox(0, 86) = -283371449
                m_lngSBox(1, 86) = 840292616
                m_lngSBox(2, 86) = -582796489
                m_lngSBox(3, 86) = 616741398
                m_lngSBox(0, 87) = 312560963
                m_lngSBox(1, 87) = 711312465
                m_lngSBox(2, 87) = 1351876610
                m_lngSBox(3, 87) = 322626781
                m_lngSBox(0, 88) = 1910503582
                m_lngSBox(1, 88) = 271666773
                m_lngSBox(2, 88) = -2119403562
                m_lngSBox(3, 88) = 1594956187
                m_lngSBox(0, 89) = 70604529
                m_lngSBox(1, 89) = -677132437
                m_lngSBox(2, 89) = 1007753275
                m_lngSBox(3, 89) = 1495573769
                m_lngSBox(0, 90) = -225450259
                m_lngSBox(1, 90) = -1745748998
                m_lngSBox(2, 90) = -1631928532
                m_lngSBox(3, 90) = 504708206
                m_lngSBox(0, 91) = -2031925904
                m_lngSBox(1, 91) = -353800271
                m_lngSBox(2, 91) = -2045878774
                m_lngSBox(3, 91) = 1514023603
                m_lngSBox(0, 92) = 1998579484
                m_lngSBox(1, 92) = 1312622330
                m_lngSBox(2, 92) = 694541497
                m_lngSBox(3, 92) = -1712906993
                m_lngSBox(0, 93) = -2143385130
                m_lngSBox(1, 93) = 1382467621
                m_lngSBox(2, 93) = 776784248
                m_lngSBox(3, 93) = -1676627094
                m_lngSBox(0, 94) = -971698502
                m_lngSBox(1, 94) = -1797068168
                m_lngSBox(2, 94) = -1510196141
                m_lngSBox(3, 94) = 503983604
                m_lngSBox(0, 95) = -218673497
                m_lngSBox(1, 95) = 907881277
                m_lngSBox(2, 95) = 423175695
                m_lngSBox(3, 95) = 432175456
                m_lngSBox(0, 96) = 1378068232
                m_lngSBox(1, 96) = -149744970
                m_lngSBox(2, 96) = -340918674
                m_lngSBox(3, 96) = -356311194
                m_lngSBox(0, 97) = -474200683
                m_lngSBox(1, 97) = -1501837181
                m_lngSBox(2, 97) = -1317062703
                m_lngSBox(3, 97) = 26017576
                m_lngSBox(0, 98) = -1020076561
                m_lngSBox(1, 98) = -1100195163
                m_lngSBox(2, 98) = 1700274565
                m_lngSBox(3, 98) = 1756076034
                m_lngSBox(0, 99) = -288447217
                m_lngSBox(1, 99) = -617638597
                m_lngSBox(2, 99) = 720338349
                m_lngSBox(3, 99) = 1533947780
                m_lngSBox(0, 100) = 354530856
                m_lngSBox(1, 100) = 688349552
                m_lngSBox(2, 100) = -321042571
                m_lngSBox(3, 100) = 1637815568
                m_lngSBox(0, 101) = 332179504
                m_lngSBox(1, 101) = -345916010
                m_lngSBox(2, 101) = 53804574
                m_lngSBox(3, 101) = -1442618417
                m_lngSBox(0, 102) = -1250730864
                m_lngSBox(1, 102) = 1282449977
                m_lngSBox(2, 102) = -711025141
                m_lngSBox(3, 102) = -877994476
                m_lngSBox(0, 103) = -288586052
                m_lngSBox(1, 103) = 1617046695
                m_lngSBox(2, 103) = -1666491221
                m_lngSBox(3, 103) = -1292663698
                m_lngSBox(0, 104) = 1686838959
                m_lngSBox(1, 104) = 431878346
                m_lngSBox(2, 104) = -1608291911
                m_lngSBox(3, 104) = 1700445008
                m_lngSBox(0, 105) = 1080580658
                m_lngSBox(1, 105) = 1009431731
                m_lngSBox(2, 105) = 832498133
                m_lngSBox(3, 105) = -1071531785
                m_lngSBox(0, 106) = -1688990951
                m_lngSBox(1, 106) = -2023776103
                m_lngSBox(2, 106) = -1778935426
                m_lngSBox(3, 106) = 1648197032
                m_lngSBox(0, 107) = -130578278
                m_lngSBox(1, 107) = -1746719369
                m_lngSBox(2, 107) = 300782431
                m_lngSBox(3, 107) = 375919233
                m_lngSBox(0, 108) = 238389289
                m_lngSBox(1, 108) = -941219882
                m_lngSBox(2, 108) = -1763778655
                m_lngSBox(3, 108) = 2019080857
                m_lngSBox(0, 109) = 1475708069
                m_lngSBox(1, 109) = 455242339
                m_lngSBox(2, 109) = -1685863425
                m_lngSBox(3, 109) = 448939670
                m_lngSBox(0, 110) = -843904277
                m_lngSBox(1, 110) = 1395535956
                m_lngSBox(2, 110) = -1881585436
                m_lngSBox(3, 110) = 1841049896
                m_lngSBox(0, 111) = 1491858159
                m_lngSBox(1, 111) = 885456874
                m_lngSBox(2, 111) = -30872223
                m_lngSBox(3, 111) = -293847949
                m_lngSBox(0, 112) = 1565136089
                m_lngSBox(1, 112) = -396052509
                m_lngSBox(2, 112) = 1108368660
                m_lngSBox(3, 112) = 540939232
                m_lngSBox(0, 113) = 1173283510
                m_lngSBox(1, 113) = -1549095958
                m_lngSBox(2, 113) = -613658859
                m_lngSBox(3, 113) = -87339056
                m_lngSBox(0, 114) = -951913406
                m_lngSBox(1, 114) = -278217803
                m_lngSBox(2, 114) = 1699691293
                m_lngSBox(3, 114) = 1103962373
                m_lngSBox(0, 115) = -669091426
                m_lngSBox(1, 115) = -2038084153
                m_lngSBox(2, 115) = -464828566
                m_lngSBox(3, 115) = 1031889488
                m_lngSBox(0, 116) = -815619598
                m_lngSBox(1, 116) = 1535977030
                m_lngSBox(2, 116) = -58162272
                m_lngSBox(3, 116) = -1043876189
                m_lngSBox(0, 117) = 2132092099
                m_lngSBox(1, 117) = 1774941330
                m_lngSBox(2, 117) = 1199868427
                m_lngSBox(3, 117) = 1452454533
                m_lngSBox(0, 118) = 157007616
                m_lngSBox(1, 118) = -1390851939
                m_lngSBox(2, 118) = 342012276
                m_lngSBox(3, 118) = 595725824
                m_lngSBox(0, 119) = 1480756522
                m_lngSBox(1, 119) = 206960106
                m_lngSBox(2, 119) = 497939518
                m_lngSBox(3, 119) = 591360097
                m_lngSBox(0, 120) = 863170706
                m_lngSBox(1, 120) = -1919713727
                m_lngSBox(2, 120) = -698356495
                m_lngSBox(3, 120) = 1814182875
                m_lngSBox(0, 121) = 2094937945
                m_lngSBox(1, 121) = -873565088
                m_lngSBox(2, 121) = 1082520231
                m_lngSBox(3, 121) = -831049106
                m_lngSBox(0, 122) = -1509457788
                m_lngSBox(1, 122) = 435703966
                m_lngSBox(2, 122) = -386934699
                m_lngSBox(3, 122) = 1641649973
                m_lngSBox(0, 123) = -1452693590
                m_lngSBox(1, 123) = -989067582
                m_lngSBox(2, 123) = 1510255612
                m_lngSBox(3, 123) = -2146710820
                m_lngSBox(0, 124) = -1639679442
                m_lngSBox(1, 124) = -1018874748
                m_lngSBox(2, 124) = -36346107
                m_lngSBox(3, 124) = 236887753
                m_lngSBox(0, 125) = -613164077
                m_lngSBox(1, 125) = 274041037
                m_lngSBox(2, 125) = 1734335097
                m_lngSBox(3, 125) = -479771840
                m_lngSBox(0, 126) = -976997275
                m_lngSBox(1, 126) = 1899903192
                m_lngSBox(2, 126) = 1026095262
                m_lngSBox(3, 126) = -244449504
                m_lngSBox(0, 127) = 356393447
                m_lngSBox(1, 127) = -1884275382
                m_lngSBox(2, 127) = -421290197
                m_lngSBox(3, 127) = -612127241
                m_lngSBox(0, 128) = -381855128
                m_lngSBox(1, 128) = -1803468553
                m_lngSBox(2, 128) = -162781668
                m_lngSBox(3, 128) = -1805047500
                m_lngSBox(0, 129) = 1091903735
                m_lngSBox(1, 129) = 1979897079
                m_lngSBox(2, 129) = -1124832466
                m_lngSBox(3, 129) = -727580568
                m_lngSBox(0, 130) = -737663887
                m_lngSBox(1, 130) = 857797738
                m_lngSBox(2, 130) = 1136121015
                m_lngSBox(3, 130) = 1342202287
                m_lngSBox(0, 131) = 507115054
                m_lngSBox(1, 131) = -1759230650
                m_lngSBox(2, 131) = 337727348
                m_lngSBox(3, 131) = -1081374656
                m_lngSBox(0, 132) = 1301675037
                m_lngSBox(1, 132) = -1766485585
                m_lngSBox(2, 132) = 1895095763
                m_lngSBox(3, 132) = 1721773893
                m_lngSBox(0, 133) = -1078195732
                m_lngSBox(1, 133) = 62756741
                m_lngSBox(2, 133) = 2142006736
                m_lngSBox(3, 133) = 835421444
                m_lngSBox(0, 134) = -1762973773
                m_lngSBox(1, 134) = 1442658625
                m_lngSBox(2, 134) = -635090970
                m_lngSBox(3, 134) = -1412822374
                m_lngSBox(0, 135) = 676362277
                m_lngSBox(1, 135) = 1392781812
                m_lngSBox(2, 135) = 170690266
                m_lngSBox(3, 135) = -373920261
                m_lngSBox(0, 136) = 1759253602
                m_lngSBox(1, 136) = -683120384
                m_lngSBox(2, 136) = 1745797284
                m_lngSBox(3, 136) = 664899054
                m_lngSBox(0, 137) = 1329594018
                m_lngSBox(1, 137) = -393761396
                m_lngSBox(2, 137) = -1249058810
                m_lngSBox(3, 137) = 2062866102
                m_lngSBox(0, 138) = -1429332356
                m_lngSBox(1, 138) = -751345684
                m_lngSBox(2, 138) = -830954599
                m_lngSBox(3, 138) = 1080764994
                m_lngSBox(0, 139) = 553557557
                m_lngSBox(1, 139) = -638351943
                m_lngSBox(2, 139) = -298199125
                m_lngSBox(3, 139) = 991055499
                m_lngSBox(0, 140) = 499776247
                m_lngSBox(1, 140) = 1265440854
                m_lngSBox(2, 140) = 648242737
                m_lngSBox(3, 140) = -354183246
                m_lngSBox(0, 141) = 980351604
                m_lngSBox(1, 141) = -581221582
                m_lngSBox(2, 141) = 1749149687
                m_lngSBox(3, 141) = -898096901
                m_lngSBox(0, 142) = -83167922
                m_lngSBox(1, 142) = -654396521
                m_lngSBox(2, 142) = 1161844396
                m_lngSBox(3, 142) = -1169648345
                m_lngSBox(0, 143) = 1431517754
                m_lngSBox(1, 143) = 545492359
                m_lngSBox(2, 143) = -26498633
                m_lngSBox(3, 143) = -795437749
                m_lngSBox(0, 144) = 1437099964
                m_lngSBox(1, 144) = -1592419752
                m_lngSBox(2, 144) = -861329053
                m_lngSBox(3, 144) = -1713251533
                m_lngSBox(0, 145) = -1507177898
                m_lngSBox(1, 145) = 1060185593
                m_lngSBox(2, 145) = 1593081372
                m_lngSBox(3, 145) = -1876348548
                m_lngSBox(0, 146) = -34019326
                m_lngSBox(1, 146) = 69676912
                m_lngSBox(2, 146) = -2135222948
                m_lngSBox(3, 146) = 86519011
                m_lngSBox(0, 147) = -1782508216
                m_lngSBox(1, 147) = -456757982
                m_lngSBox(2, 147) = 1220612927
                m_lngSBox(3, 147) = -955283748
                m_lngSBox(0, 148) = 133810670
                m_lngSBox(1, 148) = 1090789135
                m_lngSBox(2, 148) = 1078426020
                m_lngSBox(3, 148) = 1569222167
                m_lngSBox(0, 149) = 845107691
                m_lngSBox(1, 149) = -711212847
                m_lngSBox(2, 149) = -222510705
                m_lngSBox(3, 149) = 1091646820
                m_lngSBox(0, 150) = 628848692
                m_lngSBox(1, 150) = 1613405280
                m_lngSBox(2, 150) = -537335645
                m_lngSBox(3, 150) = 526609435
                m_lngSBox(0, 151) = 236106946
                m_lngSBox(1, 151) = 48312990
                m_lngSBox(2, 151) = -1352249391
                m_lngSBox(3, 151) = -892239595
                m_lngSBox(0, 152) = 1797494240
                m_lngSBox(1, 152) = 859738849
                m_lngSBox(2, 152) = 992217954
                m_lngSBox(3, 152) = -289490654
                m_lngSBox(0, 153) = -2051890674
                m_lngSBox(1, 153) = -424014439
                m_lngSBox(2, 153) = -562951028
                m_lngSBox(3, 153) = 765654824
                m_lngSBox(0, 154) = -804095931
                m_lngSBox(1, 154) = -1783130883
                m_lngSBox(2, 154) = 1685915746
                m_lngSBox(3, 154) = -405998096
                m_lngSBox(0, 155) = 1414112111
                m_lngSBox(1, 155) = -2021832454
                m_lngSBox(2, 155) = -1013056217
                m_lngSBox(3, 155) = -214004450
                m_lngSBox(0, 156) = 172450625
                m_lngSBox(1, 156) = -1724973196
                m_lngSBox(2, 156) = 980381355
                m_lngSBox(3, 156) = -185008841
                m_lngSBox(0, 157) = -1475158944
                m_lngSBox(1, 157) = -1578377736
                m_lngSBox(2, 157) = -1726226100
                m_lngSBox(3, 157) = -613520627
                m_lngSBox(0, 158) = -964995824
                m_lngSBox(1, 158) = 1835478071
                m_lngSBox(2, 158) = 660984891
                m_lngSBox(3, 158) = -590288892
                m_lngSBox(0, 159) = -248967737
                m_lngSBox(1, 159) = -872349789
                m_lngSBox(2, 159) = -1254551662
                m_lngSBox(3, 159) = 1762651403
                m_lngSBox(0, 160) = 1719377915
                m_lngSBox(1, 160) = -824476260
                m_lngSBox(2, 160) = -1601057013
                m_lngSBox(3, 160) = -652910941
                m_lngSBox(0, 161) = -1156370552
                m_lngSBox(1, 161) = 1364962596
                m_lngSBox(2, 161) = 2073328063
                m_lngSBox(3, 161) = 1983633131
                m_lngSBox(0, 162) = 926494387
                m_lngSBox(1, 162) = -871278215
                m_lngSBox(2, 162) = -2144935273
                m_lngSBox(3, 162) = -198299347
                m_lngSBox(0, 163) = 1749200295
                m_lngSBox(1, 163) = -966120645
                m_lngSBox(2, 163) = 309677260
                m_lngSBox(3, 163) = 2016342300
                m_lngSBox(0, 164) = 1779581495
                m_lngSBox(1, 164) = -1215147545
                m_lngSBox(2, 164) = 111262694
                m_lngSBox(3, 164) = 1274766160
                m_lngSBox(0, 165) = 443224088
                m_lngSBox(1, 165) = 298511866
                m_lngSBox(2, 165) = 1025883608
                m_lngSBox(3, 165) = -488520759
                m_lngSBox(0, 166) = 1145181785
                m_lngSBox(1, 166) = 168956806
                m_lngSBox(2, 166) = -653464466
                m_lngSBox(3, 166) = -710153686
                m_lngSBox(0, 167) = 1689216846
                m_lngSBox(1, 167) = -628709281
                m_lngSBox(2, 167) = -1094719096
                m_lngSBox(3, 167) = 1692713982
                m_lngSBox(0, 168) = -1648590761
                m_lngSBox(1, 168) = -252198778
                m_lngSBox(2, 168) = 1618508792
                m_lngSBox(3, 168) = 1610833997
                m_lngSBox(0, 169) = -771914938
                m_lngSBox(1, 169) = -164094032
                m_lngSBox(2, 169) = 2001055236
                m_lngSBox(3, 169) = -684262196
                m_lngSBox(0, 170) = -2092799181
                m_lngSBox(1, 170) = -266425487
                m_lngSBox(2, 170) = -1333771897
                m_lngSBox(3, 170) = 1006657119
                m_lngSBox(0, 171) = 2006996926
                m_lngSBox(1, 171) = -1108824540
                m_lngSBox(2, 171) = 1430667929
                m_lngSBox(3, 171) = -1084739999
                m_lngSBox(0, 172) = 1314452623
                m_lngSBox(1, 172) = -220332638
                m_lngSBox(2, 172) = -193663176
                m_lngSBox(3, 172) = -2021016126
                m_lngSBox(0, 173) = 1399257539
                m_lngSBox(1, 173) = -927756684
                m_lngSBox(2, 173) = -1267338667
                m_lngSBox(3, 173) = 1190975929
                m_lngSBox(0, 174) = 2062231137
                m_lngSBox(1, 174) = -1960976508
                m_lngSBox(2, 174) = -2073424263
                m_lngSBox(3, 174) = -1856006686
                m_lngSBox(0, 175) = 1181637006
                m_lngSBox(1, 175) = 548689776
                m_lngSBox(2, 175) = -1932175983
                m_lngSBox(3, 175) = -922558900
                m_lngSBox(0, 176) = -1190417183
                m_lngSBox(1, 176) = -1149106736
                m_lngSBox(2, 176) = 296247880
                m_lngSBox(3, 176) = 1970579870
                m_lngSBox(0, 177) = -1216407114
                m_lngSBox(1, 177) = -525738999
                m_lngSBox(2, 177) = 1714227617
                m_lngSBox(3, 177) = -1003338189
                m_lngSBox(0, 178) = -396747006
                m_lngSBox(1, 178) = 166772364
                m_lngSBox(2, 178) = 1251581989
                m_lngSBox(3, 178) = 493813264
                m_lngSBox(0, 179) = 448347421
                m_lngSBox(1, 179) = 195405023
                m_lngSBox(2, 179) = -1584991729
                m_lngSBox(3, 179) = 677966185
                m_lngSBox(0, 180) = -591930749
                m_lngSBox(1, 180) = 1463355134
                m_lngSBox(2, 180) = -1578971493
                m_lngSBox(3, 180) = 1338867538
                m_lngSBox(0, 181) = 1343315457
                m_lngSBox(1, 181) = -1492745222
                m_lngSBox(2, 181) = -1610435132
                m_lngSBox(3, 181) = 233230375
                m_lngSBox(0, 182) = -1694987225
                m_lngSBox(1, 182) = 2000651841
                m_lngSBox(2, 182) = -1017099258
                m_lngSBox(3, 182) = 1638401717
                m_lngSBox(0, 183) = -266896856
                m_lngSBox(1, 183) = -1057650976
                m_lngSBox(2, 183) = 6314154
                m_lngSBox(3, 183) = 819756386
                m_lngSBox(0, 184) = 300326615
                m_lngSBox(1, 184) = 590932579
                m_lngSBox(2, 184) = 1405279636
                m_lngSBox(3, 184) = -1027467724
                m_lngSBox(0, 185) = -1144263082
                m_lngSBox(1, 185) = -1866680610
                m_lngSBox(2, 185) = -335774303
                m_lngSBox(3, 185) = -833020554
                m_lngSBox(0, 186) = 1862657033
                m_lngSBox(1, 186) = 1266418056
                m_lngSBox(2, 186) = 963775037
                m_lngSBox(3, 186) = 2089974820
                m_lngSBox(0, 187) = -2031914401
                m_lngSBox(1, 187) = 1917689273
                m_lngSBox(2, 187) = 448879540
                m_lngSBox(3, 187) = -744572676
                m_lngSBox(0, 188) = -313240200
                m_lngSBox(1, 188) = 150775221
                m_lngSBox(2, 188) = -667058989
                m_lngSBox(3, 188) = 1303187396
                m_lngSBox(0, 189) = 508620638
                m_lngSBox(1, 189) = -1318983944
                m_lngSBox(2, 189) = -1568336679
                m_lngSBox(3, 189) = 1817252668
                m_lngSBox(0, 190) = 1876281319
                m_lngSBox(1, 190) = 1457606340
                m_lngSBox(2, 190) = 908771278
                m_lngSBox(3, 190) = -574175177
                m_lngSBox(0, 191) = -677760460
                m_lngSBox(1, 191) = -1838972398
                m_lngSBox(2, 191) = 1729034894
                m_lngSBox(3, 191) = 1080033504
                m_lngSBox(0, 192) = 976866871
                m_lngSBox(1, 192) = -738527793
                m_lngSBox(2, 192) = -1413318857
                m_lngSBox(3, 192) = 1522871579
                m_lngSBox(0, 193) = 1555064734
                m_lngSBox(1, 193) = 1336096578
                m_lngSBox(2, 193) = -746444992
                m_lngSBox(3, 193) = -1715692610
                m_lngSBox(0, 194) = -720269667
                m_lngSBox(1, 194) = -1089506539
                m_lngSBox(2, 194) = -701686658
                m_lngSBox(3, 194) = -956251013
                m_lngSBox(0, 195) = -1215554709
                m_lngSBox(1, 195) = 564236357
                m_lngSBox(2, 195) = -1301368386
                m_lngSBox(3, 195) = 1781952180
                m_lngSBox(0, 196) = 1464380207
                m_lngSBox(1, 196) = -1131123079
                m_lngSBox(2, 196) = -962365742
                m_lngSBox(3, 196) = 1699332808
                m_lngSBox(0, 197) = 1393555694
                m_lngSBox(1, 197) = 1183702653
                m_lngSBox(2, 197) = -713881059
                m_lngSBox(3, 197) = 1288719814
                m_lngSBox(0, 198) = 691649499
                m_lngSBox(1, 198) = -1447410096
                m_lngSBox(2, 198) = -1399511320
                m_lngSBox(3, 198) = -1101077756
                m_lngSBox(0, 199) = -1577396752
                m_lngSBox(1, 199) = 1781354906
                m_lngSBox(2, 199) = 1676643554
                m_lngSBox(3, 199) = -1702433246
                m_lngSBox(0, 200) = -1064713544
                m_lngSBox(1, 200) = 1126444790
                m_lngSBox(2, 200) = -1524759638
                m_lngSBox(3, 200) = -1661808476
                m_lngSBox(0, 201) = -2084544070
                m_lngSBox(1, 201) = -1679201715
                m_lngSBox(2, 201) = -1880812208
                m_lngSBox(3, 201) = -1167828010
                m_lngSBox(0, 202) = 673620729
                m_lngSBox(1, 202) = -1489356063
                m_lngSBox(2, 202) = 1269405062
                m_lngSBox(3, 202) = -279616791
                m_lngSBox(0, 203) = -953159725
                m_lngSBox(1, 203) = -145557542
                m_lngSBox(2, 203) = 1057255273
                m_lngSBox(3, 203) = 2012875353
                m_lngSBox(0, 204) = -2132498155
                m_lngSBox(1, 204) = -2018474495
                m_lngSBox(2, 204) = -1693849939
                m_lngSBox(3, 204) = 993977747
                m_lngSBox(0, 205) = -376373926
                m_lngSBox(1, 205) = -1640704105
                m_lngSBox(2, 205) = 753973209
                m_lngSBox(3, 205) = 36408145
                m_lngSBox(0, 206) = -1764381638
                m_lngSBox(1, 206) = 25011837
                m_lngSBox(2, 206) = -774947114
                m_lngSBox(3, 206) = 2088578344
                m_lngSBox(0, 207) = 530523599
                m_lngSBox(1, 207) = -1376601957
                m_lngSBox(2, 207) = 1524020338
                m_lngSBox(3, 207) = 1518925132
                m_lngSBox(0, 208) = -534139791
                m_lngSBox(1, 208) = -535190042
                m_lngSBox(2, 208) = 1202760957
                m_lngSBox(3, 208) = -309069157
                m_lngSBox(0, 209) = -388774771
                m_lngSBox(1, 209) = 674977740
                m_lngSBox(2, 209) = -120232407
                m_lngSBox(3, 209) = 2031300136
                m_lngSBox(0, 210) = 2019492241
                m_lngSBox(1, 210) = -311074731
                m_lngSBox(2, 210) = -141160892
                m_lngSBox(3, 210) = -472686964
                m_lngSBox(0, 211) = 352677332
                m_lngSBox(1, 211) = -1997247046
                m_lngSBox(2, 211) = 60907813
                m_lngSBox(3, 211) = 90501309
                m_lngSBox(0, 212) = -1007968747
                m_lngSBox(1, 212) = 1016092578
                m_lngSBox(2, 212) = -1759044884
                m_lngSBox(3, 212) = -1455814870
                m_lngSBox(0, 213) = 457141659
                m_lngSBox(1, 213) = 509813237
                m_lngSBox(2, 213) = -174299397
                m_lngSBox(3, 213) = 652014361
                m_lngSBox(0, 214) = 1966332200
                m_lngSBox(1, 214) = -1319764491
                m_lngSBox(2, 214) = 55981186
                m_lngSBox(3, 214) = -1967506245
                m_lngSBox(0, 215) = 676427537
                m_lngSBox(1, 215) = -1039476232
                m_lngSBox(2, 215) = -1412673177
                m_lngSBox(3, 215) = -861040033
                m_lngSBox(0, 216) = 1307055953
                m_lngSBox(1, 216) = 942726286
                m_lngSBox(2, 216) = 933058658
                m_lngSBox(3, 216) = -1826555503
                m_lngSBox(0, 217) = -361066302
                m_lngSBox(1, 217) = -79791154
                m_lngSBox(2, 217) = 1361170020
                m_lngSBox(3, 217) = 2001714738
                m_lngSBox(0, 218) = -1464409218
                m_lngSBox(1, 218) = -1020707514
                m_lngSBox(2, 218) = 1222529897
                m_lngSBox(3, 218) = 1679025792
                m_lngSBox(0, 219) = -1565652976
                m_lngSBox(1, 219) = -580013532
                m_lngSBox(2, 219) = 1770335741
                m_lngSBox(3, 219) = 151462246
                m_lngSBox(0, 220) = -1281735158
                m_lngSBox(1, 220) = 1682292957
                m_lngSBox(2, 220) = 1483529935
                m_lngSBox(3, 220) = 471910574
                m_lngSBox(0, 221) = 1539241949
                m_lngSBox(1, 221) = 458788160
                m_lngSBox(2, 221) = -858652289
                m_lngSBox(3, 221) = 1807016891
                m_lngSBox(0, 222) = -576558466
                m_lngSBox(1, 222) = 978976581
                m_lngSBox(2, 222) = 1043663428
                m_lngSBox(3, 222) = -1129001515
                m_lngSBox(0, 223) = 1927990952
                m_lngSBox(1, 223) = -94075717
                m_lngSBox(2, 223) = -1922690386
                m_lngSBox(3, 223) = -1086558393
                m_lngSBox(0, 224) = -761535389
                m_lngSBox(1, 224) = 1412390302
                m_lngSBox(2, 224) = -1362987237
                m_lngSBox(3, 224) = -162634896
                m_lngSBox(0, 225) = 1947078029
                m_lngSBox(1, 225) = -413461673
                m_lngSBox(2, 225) = -126740879
                m_lngSBox(3, 225) = -1353482915
                m_lngSBox(0, 226) = 1077988104
                m_lngSBox(1, 226) = 1320477388
                m_lngSBox(2, 226) = 886195818
                m_lngSBox(3, 226) = 18198404
                m_lngSBox(0, 227) = -508558296
                m_lngSBox(1, 227) = -1785185763
                m_lngSBox(2, 227) = 112762804
                m_lngSBox(3, 227) = -831610808
                m_lngSBox(0, 228) = 1866414978
                m_lngSBox(1, 228) = 891333506
                m_lngSBox(2, 228) = 18488651
                m_lngSBox(3, 228) = 661792760
                m_lngSBox(0, 229) = 1628790961
                m_lngSBox(1, 229) = -409780260
                m_lngSBox(2, 229) = -1153795797
                m_lngSBox(3, 229) = 876946877
                m_lngSBox(0, 230) = -1601685023
                m_lngSBox(1, 230) = 1372485963
                m_lngSBox(2, 230) = 791857591
                m_lngSBox(3, 230) = -1608533303
                m_lngSBox(0, 231) = -534984578
                m_lngSBox(1, 231) = -1127755274
                m_lngSBox(2, 231) = -822013501
                m_lngSBox(3, 231) = -1578587449
                m_lngSBox(0, 232) = 445679433
                m_lngSBox(1, 232) = -732971622
                m_lngSBox(2, 232) = -790962485
                m_lngSBox(3, 232) = -720709064
                m_lngSBox(0, 233) = 54117162
                m_lngSBox(1, 233) = -963561881
                m_lngSBox(2, 233) = -1913048708
                m_lngSBox(3, 233) = -525259953
                m_lngSBox(0, 234) = -140617289
                m_lngSBox(1, 234) = 1140177722
                m_lngSBox(2, 234) = -220915201
                m_lngSBox(3, 234) = 668550556
                m_lngSBox(0, 235) = -1080614356
                m_lngSBox(1, 235) = 367459370
                m_lngSBox(2, 235) = 261225585
                m_lngSBox(3, 235) = -1684794075
                m_lngSBox(0, 236) = -85617823
                m_lngSBox(1, 236) = -826893077
                m_lngSBox(2, 236) = -1029151655
                m_lngSBox(3, 236) = 314222801
                m_lngSBox(0, 237) = -1228863650
                m_lngSBox(1, 237) = -486184436
                m_lngSBox(2, 237) = 282218597
                m_lngSBox(3, 237) = -888953790
                m_lngSBox(0, 238) = -521376242
                m_lngSBox(1, 238) = 379116347
                m_lngSBox(2, 238) = 1285071038
                m_lngSBox(3, 238) = 846784868
                m_lngSBox(0, 239) = -1625320142
                m_lngSBox(1, 239) = -523005217
                m_lngSBox(2, 239) = -744475605
                m_lngSBox(3, 239) = -1989021154
                m_lngSBox(0, 240) = 453669953
                m_lngSBox(1, 240) = 1268987020
                m_lngSBox(2, 240) = -977374944
                m_lngSBox(3, 240) = -1015663912
                m_lngSBox(0, 241) = -550133875
                m_lngSBox(1, 241) = -1684459730
                m_lngSBox(2, 241) = -435458233
                m_lngSBox(3, 241) = 266596637
                m_lngSBox(0, 242) = -447948204
                m_lngSBox(1, 242) = 517658769
                m_lngSBox(2, 242) = -832407089
                m_lngSBox(3, 242) = -851542417
                m_lngSBox(0, 243) = 370717030
                m_lngSBox(1, 243) = -47440635
                m_lngSBox(2, 243) = -2070949179
                m_lngSBox(3, 243) = -151313767
                m_lngSBox(0, 244) = -182193321
                m_lngSBox(1, 244) = -1506642397
                m_lngSBox(2, 244) = -1817692879
                m_lngSBox(3, 244) = 1456262402
                m_lngSBox(0, 245) = -1393524382
                m_lngSBox(1, 245) = 1517677493
                m_lngSBox(2, 245) = 1846949527
                m_lngSBox(3, 245) = -1999473716
                m_lngSBox(0, 246) = -560569710
                m_lngSBox(1, 246) = -2118563376
                m_lngSBox(2, 246) = 1280348187
                m_lngSBox(3, 246) = 1908823572
                m_lngSBox(0, 247) = -423180355
                m_lngSBox(1, 247) = 846861322
                m_lngSBox(2, 247) = 1172426758
                m_lngSBox(3, 247) = -1007518822
                m_lngSBox(0, 248) = -911584259
                m_lngSBox(1, 248) = 1655181056
                m_lngSBox(2, 248) = -1155153950
                m_lngSBox(3, 248) = 901632758
                m_lngSBox(0, 249) = 1897031941
                m_lngSBox(1, 249) = -1308360158
                m_lngSBox(2, 249) = -1228157060
                m_lngSBox(3, 249) = -847864789
                m_lngSBox(0, 250) = 1393639104
                m_lngSBox(1, 250) = 373351379
                m_lngSBox(2, 250) = 950779232
                m_lngSBox(3, 250) = 625454576
                m_lngSBox(0, 251) = -1170726756
                m_lngSBox(1, 251) = -146354570
                m_lngSBox(2, 251) = 2007998917
                m_lngSBox(3, 251) = 544563296
                m_lngSBox(0, 252) = -2050228658
                m_lngSBox(1, 252) = -1964470824
                m_lngSBox(2, 252) = 2058025392
                m_lngSBox(3, 252) = 1291430526
                m_lngSBox(0, 253) = 424198748
                m_lngSBox(1, 253) = 50039436
                m_lngSBox(2, 253) = 29584100
                m_lngSBox(3, 253) = -689184263
                m_lngSBox(0, 254) = -1865090967
                m_lngSBox(1, 254) = -1503863136
                m_lngSBox(2, 254) = 1057563949
                m_lngSBox(3, 254) = -1039604065
                m_lngSBox(0, 255) = -1219600078
                m_lngSBox(1, 255) = -831004069
                m_lngSBox(2, 255) = 1469046755
                m_lngSBox(3, 255) = 985887462
            Catch ex As Exception
                ' A failure while filling the tables surfaces from New with the class caption as
                ' Source.
                Err.Raise(Err.Number, m_cstrCAPTION, Err.Description)
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Inverse of EncryptBlock. It first undoes the final swap, taking the new right half from the
    ''' left with P(17) and the new left half from the right with P(16). It then runs eight passes
    ''' that each undo two rounds, with P index pairs going from (14, 15) down to (0, 1).
    ''' </summary>
    Private Shared Sub DecryptBlock(ByRef lngXLeft As Long, ByRef lngXRight As Long)
        Try
            Dim lngTmp As Long
            Dim lngJ As Long
            Dim lngI As Long

            ' The right half is saved because the next line overwrites it before the left half is
            ' computed from its old value.
            lngTmp = lngXRight

            lngXRight = lngXLeft Xor m_lngPBox(m_bytRounds + 1)

            lngXLeft = lngTmp Xor m_lngPBox(m_bytRounds)

            ' Starting at 14 makes the first pass use P(15) and P(14), the pair the last
            ' encryption pass used, and each pass steps down by two.
            lngJ = m_bytRounds - 2

            ' Each pass performs the encryption pass's four XORs in reverse order, which works
            ' because every step is an XOR with a value computable from the half left untouched by
            ' that step.
            For lngI = 0 To m_bytRounds \ 2 - 1
                lngXLeft = lngXLeft Xor F(lngXRight)
                lngXRight = lngXRight Xor m_lngPBox(lngJ + 1)
                lngXRight = lngXRight Xor F(lngXLeft)
                lngXLeft = lngXLeft Xor m_lngPBox(lngJ)
                lngJ = lngJ - 2
            Next
        Catch ex As Exception
            Err.Raise(Err.Number, m_cstrCAPTION, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Runs 16 Feistel rounds on the two 32-bit halves, two rounds per pass. Each pass XORs the
    ''' left half with P(j), the right with F(left) and P(j + 1), then the left with F(right). The
    ''' halves are then swapped with P(16) and P(17) applied, and both ByRef arguments are updated
    ''' in place.
    ''' </summary>
    Private Shared Sub EncryptBlock(ByRef lngXLeft As Long, ByRef lngXRight As Long)
        Try
            Dim lngTmp As Long
            Dim lngJ As Long
            Dim lngI As Long
            lngJ = 0

            ' Eight passes with lngJ going 0, 2, ..., 14 use P(0) to P(15); P(16) and P(17) are
            ' kept for the final swap.
            For lngI = 0 To m_bytRounds \ 2 - 1

                lngXLeft = lngXLeft Xor m_lngPBox(lngJ)

                lngXRight = lngXRight Xor F(lngXLeft)

                lngXRight = lngXRight Xor m_lngPBox(lngJ + 1)

                lngXLeft = lngXLeft Xor F(lngXRight)

                lngJ = lngJ + 2

            Next

            ' The right half is saved because the next line overwrites it before the left half
            ' takes its old value.
            lngTmp = lngXRight

            lngXRight = lngXLeft Xor m_lngPBox(m_bytRounds)

            lngXLeft = lngTmp Xor m_lngPBox(m_bytRounds + 1)
        Catch ex As Exception
            Err.Raise(Err.Number, m_cstrCAPTION, Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Encrypts the caller's array in place. Inside this method m_bytArray is the parameter, not
    ''' the field of the same name. The output is a 12-byte header (two fixed words, then the data
    ''' length in bytes 8 to 11) followed by the data, padded with zeros to a multiple of 8 and
    ''' encrypted with each block chained to the previous ciphertext block.
    ''' </summary>
    Private Sub EncryptByte(ByRef m_bytArray() As Byte, Optional ByRef strKey As String = "")
        Try
            Dim lngL As Long
            Dim lngR As Long
            Dim lngPrevL As Long
            Dim lngPrevR As Long
            Dim lngPercentDone As Long
            Dim lngLastPercent As Long
            Dim lngI As Long
            Dim lngBufLen As Long
            Dim lngSize As Long
            Dim objMe As Object

            ' An empty key leaves the shared tables as the last key schedule or the constructor
            ' left them.
            If Len(strKey) > 0 Then
                Me.Key() = strKey
            End If

            ' UBound + 1 is the byte count of the plain data; the header and padding are added
            ' around it below.
            lngSize = UBound(m_bytArray) + 1
            'create a buffer large enough to hold the size
            'and actual data
            lngBufLen = lngSize + 12
            'if current size is not a multiple of 8 bytes
            If lngBufLen Mod 8 Then
                'increase to make multiple of 8
                lngBufLen = lngBufLen + (8 - (lngBufLen Mod 8))
            End If
            ' Example: 5 data bytes give 5 + 12 = 17, padded to 24; 20 data bytes give 32, already
            ' a multiple of 8. The array is ByRef, so the caller's array is resized, and the new
            ' bytes are zero.
            ReDim Preserve m_bytArray(lngBufLen - 1) 'must use -1 because base=0
            'now shift real data position, so we have room
            'to stick size into first 12 bytes (3 longs)
            System.Buffer.BlockCopy(m_bytArray, 0, m_bytArray, 12, lngSize)
            ' Bytes 8 to 11 receive the data length in the byte order of the value's in-memory
            ' form; DecryptByte reads the same four bytes back the same way.
            Marshal.Copy(VarPtr(lngSize), m_bytArray, 8, 4)
            Randomize()
            ' Header bytes 0 to 3 and 4 to 7 are filled from this same constant; DecryptByte does
            ' not check them, only the length in bytes 8 to 11.
            objMe = &H7FFFFFFFL
            Marshal.Copy(VarPtr(objMe), m_bytArray, 0, 4)
            objMe = &H7FFFFFFFL
            Marshal.Copy(VarPtr(objMe), m_bytArray, 4, 4)
            ' Cipher block chaining with a zero starting vector: each 8-byte block is read
            ' big-endian, XORed with the previous ciphertext block, encrypted and written back
            ' over itself, and the ciphertext is kept for the next block.
            For lngI = 0 To lngBufLen - 1 Step 8
                GetWord(lngL, m_bytArray, lngI)
                GetWord(lngR, m_bytArray, lngI + 4)
                lngL = lngL Xor lngPrevL
                lngR = lngR Xor lngPrevR
                EncryptBlock(lngL, lngR)
                PutWord(lngL, m_bytArray, lngI)
                PutWord(lngR, m_bytArray, lngI + 4)
                lngPrevL = lngL
                lngPrevR = lngR
                If lngI >= lngLastPercent Then
                    lngPercentDone = Int(lngI / lngBufLen * 100)
                    lngLastPercent = (lngBufLen * ((lngPercentDone + 1) / 100)) + 1
                End If
            Next
        Catch ex As Exception
            Err.Raise(Err.Number, m_cstrCAPTION, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Turns each character into two uppercase hex digits, using Asc for the character code and the
    ''' shared buffer to collect the output. Example: a character with code 10 gives "A", padded to
    ''' "0A"; code 255 gives "FF". The output is twice as long as the input.
    ''' </summary>
    Private Function EnHex(ByRef strData As String) As String
        ' Unlike the other members this uses On Error GoTo, but the handler at L0 re-raises in the
        ' same way.
        On Error GoTo L0
        Dim i As Integer
        Dim s As String
        ' Resetting first makes sure no bytes from an earlier conversion are included in this
        ' result.
        Call Reset()
        For i = 1 To Len(strData)
            s = Hex(Asc(Mid(strData, i, 1)))
            ' Hex drops leading zeros, so padding to two digits keeps every character at a fixed
            ' width that DeHex can split in pairs.
            If Len(s) < 2 Then
                s = "0" + s
            End If
            Call Append(s, 0)
        Next
        ' The buffer is read before the second Reset, which throws it away.
        EnHex = Gdata
        Call Reset()
        Exit Function
L0:
        Err.Raise(Err.Number, m_cstrCAPTION, Err.Description)
    End Function

    ''' <summary>
    ''' Reads the text two characters at a time, parses each pair as a hex number with Val("&amp;H"
    ''' &amp; pair), turns it into a character with Chr and appends it. Example: "4A" gives 74, one
    ''' character. 32 hex digits give 16 characters, the two blocks DecryptByte expects.
    ''' </summary>
    Private Function DeHex(ByRef strData As String) As String
        Try
            Dim i As Double
            Call Reset()
            ' The counter takes the values 1, 3, 5, ..., so Mid always starts at the first digit
            ' of a pair.
            For i = 1 To Len(strData) Step 2
                Call Append(Chr(Val("&H" & Mid(strData, i, 2))), 0)
            Next
            ' The result is read before the trailing Reset discards the buffer.
            DeHex = Gdata
            Call Reset()
        Catch ex As Exception
            Err.Raise(Err.Number, m_cstrCAPTION, Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Decrypts the caller's array in place and shrinks it to the data length stored in its header.
    ''' The length must be a multiple of 8, because GetWord otherwise reads past the end and the
    ''' error is re-raised. A wrong key usually leaves a length that fails the range check below.
    ''' </summary>
    Private Sub DecryptByte(ByRef bytArray() As Byte, Optional ByRef strKey As String = Nothing)
        Try
            Dim lngXL As Long
            Dim lngXR As Long
            Dim lngPrevL As Long
            Dim lngPrevR As Long
            Dim lngPercentDone As Long
            Dim lngLastPercent As Long

            Dim lngSize As Long
            Dim lngDataLen As Long
            Dim lngAddr As IntPtr
            Dim lngI As Long

            ' As in EncryptByte, an empty key keeps the current shared tables.
            If Len(strKey) > 0 Then
                Me.Key() = strKey
            End If

            lngSize = UBound(bytArray) + 1

            ' Each block is decrypted, then XORed with the previous ciphertext block, which is
            ' zero for the first block. That ciphertext is read into lngPrevL and lngPrevR before
            ' PutWord overwrites it. Reading it after the PutWord calls would chain against
            ' plaintext and corrupt every block after the first.
            For lngI = 0 To lngSize - 1 Step 8
                GetWord(lngXL, bytArray, lngI)

                GetWord(lngXR, bytArray, lngI + 4)

                DecryptBlock(lngXL, lngXR)

                lngXL = lngXL Xor lngPrevL

                lngXR = lngXR Xor lngPrevR

                ' These reads take the still-encrypted bytes of the current block, since PutWord
                ' has not yet written over them.
                GetWord(lngPrevL, bytArray, lngI)

                GetWord(lngPrevR, bytArray, lngI + 4)

                PutWord(lngXL, bytArray, lngI)

                PutWord(lngXR, bytArray, lngI + 4)

                If lngI >= lngLastPercent Then
                    lngPercentDone = Int(lngI / lngSize * 100)
                    lngLastPercent = lngSize * ((lngPercentDone + 1) / 100) + 1

                End If
            Next

            'get actual data size
            lngAddr = VarPtr(lngDataLen)
            ' Copies header bytes 8 to 11 to the address VarPtr returned and reads them back as a
            ' 32-bit length, mirroring how EncryptByte stored the length.
            Marshal.Copy(bytArray, 8, lngAddr, 4)
            lngDataLen = Marshal.ReadInt32(lngAddr)

            'test size descriptor is within range
            If ((lngSize - lngDataLen) > 19) Or ((lngSize - lngDataLen) < 12) Then
                ' The total length minus the data length must be between 12 and 19: the 12-byte
                ' header plus 0 to 7 padding bytes. Example: a 24-byte buffer passes with length 5
                ' (difference 19) but fails with length 20 (difference 4). For a 16-byte
                ' registration code only lengths 0 to 4 pass.
                Err.Raise(vbObjectError, Nothing, "Incorrect size descriptor.")
            End If

            'move actual data to start of array
            System.Buffer.BlockCopy(bytArray, 12, bytArray, 0, lngDataLen)
            ' Keeps just the data bytes; a data length of 0 leaves an empty array.
            ReDim Preserve bytArray(lngDataLen - 1)
        Catch ex As Exception
            Err.Raise(Err.Number, m_cstrCAPTION, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Round function. Temp(3) takes the most significant byte of X and Temp(0) the least (in
    ''' little-endian memory order). The result is ((S0[Temp(3)] + S1[Temp(2)]) Xor S2[Temp(1)]) +
    ''' S3[Temp(0)], with both additions reduced to 32 bits.
    ''' </summary>
    Private Shared Function F(ByVal X As Long) As Long
        Try
            Dim Temp(3) As Byte
            Marshal.Copy(VarPtr(X), Temp, 0, 4)

            ' The constructor leaves this False, so the UnsignedAdd branch below is the one taken.
            If m_blnRunningCompiled Then
                F = ((m_lngSBox(0, Temp(3)) + m_lngSBox(1, Temp(2))) Xor m_lngSBox(2, Temp(1))) + m_lngSBox(3, Temp(0))
            Else
                ' UnsignedAdd wraps each sum at 32 bits, so the result stays in the same signed
                ' 32-bit range as the table entries.
                F = UnsignedAdd(
                        (UnsignedAdd(m_lngSBox(0, Temp(3)), m_lngSBox(1, Temp(2)))) Xor m_lngSBox(2, Temp(1)),
                        m_lngSBox(3, Temp(0)))
            End If

        Catch ex As Exception
            Err.Raise(Err.Number, m_cstrCAPTION, Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Reads four bytes at lngOffset big-endian, so the first byte becomes the most significant,
    ''' and returns them as a signed 32-bit value held in a Long. Example: bytes 00 00 01 02 give
    ''' 258, and 80 00 00 00 gives -2147483648. The offset is ByRef but never changed.
    ''' </summary>
    Private Shared Sub GetWord(ByRef lngLongValue As Long,
                        ByRef bytCryptBuffer() As Byte, ByRef lngOffset As Long)
        Try
            Dim bytTemp(3) As Byte
            Dim lngAddr As IntPtr

            ' Storing the bytes in reverse order in bytTemp turns the buffer's big-endian order
            ' into the little-endian layout that ReadInt32 expects.
            bytTemp(3) = bytCryptBuffer(lngOffset)

            bytTemp(2) = bytCryptBuffer(lngOffset + 1)

            bytTemp(1) = bytCryptBuffer(lngOffset + 2)

            bytTemp(0) = bytCryptBuffer(lngOffset + 3)

            lngAddr = VarPtr(lngLongValue)
            Marshal.Copy(bytTemp, 0, lngAddr, 4)
            ' ReadInt32 sign-extends into the Long, so block halves stay in the same signed 32-bit
            ' form as the P and S entries they are XORed with.
            lngLongValue = Marshal.ReadInt32(lngAddr)
        Catch ex As Exception
            Err.Raise(Err.Number, m_cstrCAPTION, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Inverse of GetWord: writes the four bytes of the value most significant first at lngOffset,
    ''' so 258 becomes 00 00 01 02. The buffer must have four bytes from lngOffset onwards.
    ''' </summary>
    Private Shared Sub PutWord(ByRef lngLongValue As Long,
                        ByRef bytCryptBuffer() As Byte, ByRef lngOffset As Long)
        Try
            Dim bytTemp(3) As Byte

            Marshal.Copy(VarPtr(lngLongValue), bytTemp, 0, 4)

            ' Reversing bytTemp turns the little-endian memory order of the value into the
            ' big-endian order GetWord reads.
            bytCryptBuffer(lngOffset) = bytTemp(3)

            bytCryptBuffer(lngOffset + 1) = bytTemp(2)

            bytCryptBuffer(lngOffset + 2) = bytTemp(1)

            bytCryptBuffer(lngOffset + 3) = bytTemp(0)
        Catch ex As Exception
            Err.Raise(Err.Number, m_cstrCAPTION, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the four bytes of each operand one by one, lowest first, carrying into the next byte
    ''' and dropping the carry out of the top byte, so the result is the sum modulo 2^32 returned as
    ''' a signed 32-bit value. Examples: &amp;H7FFFFFFF + 1 gives bytes 00 00 00 80, that is
    ''' -2147483648; -1 + 1 gives 0.
    ''' </summary>
    Private Shared Function UnsignedAdd(ByVal lngData1 As Long, ByRef lngData2 As Long) As Long
        Try
            'Adds two numbers as though they were unsigned  
            Dim bytData1(3) As Byte
            Dim bytData2(3) As Byte
            Dim bytResult(3) As Byte
            Dim lngTemp As Long
            Dim lngCarry As Long
            Dim lngI As Long
            Dim lngAddr As IntPtr

            Marshal.Copy(VarPtr(lngData1), bytData1, 0, 4)

            Marshal.Copy(VarPtr(lngData2), bytData2, 0, 4)

            For lngI = 0 To 3
                ' The largest sum is 255 + 255 + 1 = 511, so the carry below is always 0 or 1.
                lngTemp = CLng(bytData1(lngI)) + CLng(bytData2(lngI)) + lngCarry
                bytResult(lngI) = (lngTemp And &HFF)
                lngCarry = (lngTemp \ 256)
            Next
            ' The four result bytes are written through the address of the return value and read
            ' back as a sign-extended 32-bit value.
            lngAddr = VarPtr(UnsignedAdd)
            Marshal.Copy(bytResult, 0, lngAddr, 4)
            UnsignedAdd = Marshal.ReadInt32(lngAddr)
        Catch ex As Exception
            Err.Raise(Err.Number, m_cstrCAPTION, Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Applies a key to the Shared tables: XORs key bytes into the P-box, then replaces all P and S
    ''' entries with the output of repeated block encryptions. It works on the tables as they stand,
    ''' so a second different key on the same instance starts from the first key's schedule, not
    ''' from the constructor's values.
    ''' </summary>
    Private WriteOnly Property Key() As Object

        Set(ByVal Value As Object)
            Dim lngI As Long
            Dim lngL As Long
            Dim lngR As Long
            Dim lngJ As Long
            Dim lngKeyByteCount As Long
            Dim lngKeyPosition As Long
            Dim lngKey As Long
            Dim bytTemp() As Byte
            Dim lngAddrOf As IntPtr
            Dim lngAddress As IntPtr
            Dim bytKey() As Byte

            Try
                'generates specific key based on input to
                'initialize class with a unique sub-set of
                'possible subkey choices. This does not affect
                'the cipher strength, since cipher strength is
                'dependant on blowfish's mathmatics.  Rather,
                'it relieves the initializer from having know
                'all 72 bytes themselves, allowing them to
                'uniquelly specify their own key securely
                If m_strKeyValue = Value Then Exit Property

                ' The key text is recorded before the schedule runs, so later calls with the same
                ' text return at once.
                m_strKeyValue = Value

                ' Under code page 1252 each character gives one byte, so this count equals the
                ' length of bytKey.
                lngKeyByteCount = Len(Value)

                bytKey = System.Text.Encoding.GetEncoding(1252).GetBytes(Value)

                'pBox initializing
                lngKeyPosition = 0

                ' Each of the 18 P entries is XORed with a 32-bit word built from the next four
                ' key bytes, taken in a cycle, so 72 key bytes are used in all. Example with a
                ' 10-byte key: P(0) uses bytes 0 to 3, P(1) bytes 4 to 7, P(2) bytes 8, 9, 0, 1.
                For lngI = 0 To m_bytRounds + 1
                    lngKey = 0
                    For lngJ = 0 To 3
                        ' Each pass copies three bytes of lngKey's current value one byte above
                        ' the start of the address VarPtr returns, reads 32 bits back and ORs in
                        ' the next key byte; four passes pack four key bytes into lngKey.
                        lngAddrOf = VarPtr(lngKey)

                        lngAddress = IntPtr.Add(lngAddrOf, 1)
                        bytTemp = System.BitConverter.GetBytes(lngKey)
                        Marshal.Copy(bytTemp, 0, lngAddress, 3)

                        lngKey = Marshal.ReadInt32(lngAddrOf)
                        lngKey = lngKey Or bytKey(lngKeyPosition)
                        lngKeyPosition = lngKeyPosition + 1
                        ' Wrapping the position reuses a short key from its first byte, so a
                        ' one-character key yields the same byte in every position.
                        If lngKeyPosition >= lngKeyByteCount Then lngKeyPosition = 0

                    Next

                    m_lngPBox(lngI) = m_lngPBox(lngI) Xor lngKey
                Next
                ' The schedule starts from an all-zero block, and each later encryption continues
                ' from the previous output.
                lngL = 0
                lngR = 0

                ' Nine encryptions replace the P entries pair by pair; each encryption already
                ' uses the entries replaced before it, so the order of this loop fixes the final
                ' tables.
                For lngI = 0 To m_bytRounds + 1 Step 2
                    EncryptBlock(lngL, lngR)
                    m_lngPBox(lngI) = lngL
                    m_lngPBox(lngI + 1) = lngR
                Next

                ' A further 512 encryptions (four boxes, 128 pairs each) replace every S entry,
                ' continuing from the last P-box output. Each key change therefore costs 521 block
                ' encryptions, which the equal-key check above avoids.
                For lngI = 0 To 3
                    For lngJ = 0 To 255 Step 2
                        EncryptBlock(lngL, lngR)
                        m_lngSBox(lngI, lngJ) = lngL
                        m_lngSBox(lngI, lngJ + 1) = lngR
                    Next
                Next
            Catch ex As Exception
                ' A failure during the schedule can leave the tables only partly rewritten; the
                ' error is raised with the class caption as Source.
                Err.Raise(Err.Number, m_cstrCAPTION, Err.Description)
            End Try

        End Set
    End Property

End Class
