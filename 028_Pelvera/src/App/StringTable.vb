' Rebuilds a buffer of UTF-16 text from a compressed byte literal when the class is first used,
' and returns fixed slices of it as strings. The shared constructor passes the literal to
' UnpackData. UnpackData sizes the output from the packed header and fills it through UnpackInto,
' which either copies raw bytes or runs DecompressLzBlock to expand back-references and fill runs.
' Each ResourceTextNN accessor then decodes one offset and byte count of the shared EncodedBytes
' with TextEncoding. The offsets stay valid only while the packed literal is unchanged.
Imports System.Text

Namespace App
    ''' <summary>
    ''' Provides the packed text table of the program
    ''' </summary>
    ''' <remarks></remarks>
    Friend NotInheritable Class StringTable

        ''' <summary>
        ''' Shared by every accessor, which only reads from it. Several slices overlap:
        ''' ResourceText31 reads the first 24 of ResourceText30's 30 bytes at offset 2212, and
        ''' ResourceText44 reads the first 2 bytes of ResourceText09's range at 812.
        ''' </summary>
        Friend Shared ReadOnly EncodedBytes As Byte()
        ''' <summary>
        ''' Set to Encoding.Unicode, so every accessor decodes little-endian UTF-16 and each byte
        ''' count is twice the number of characters returned.
        ''' </summary>
        Friend Shared ReadOnly TextEncoding As Encoding

        ''' <summary>
        ''' Every accessor passes an offset and a byte count into EncodedBytes, and both are even so
        ''' no slice splits a UTF-16 code unit; this one returns a single character. Changing the
        ''' packed literal without recomputing these pairs shifts or truncates the text.
        ''' </summary>
        Friend Shared Function ResourceText01() As String
            Return TextEncoding.GetString(EncodedBytes, 150, 2)
        End Function
        Friend Shared Function ResourceText02() As String
            Return TextEncoding.GetString(EncodedBytes, 174, 2)
        End Function
        Friend Shared Function ResourceText03() As String
            Return TextEncoding.GetString(EncodedBytes, 1704, 8)
        End Function
        Friend Shared Function ResourceText04() As String
            Return TextEncoding.GetString(EncodedBytes, 1308, 172)
        End Function
        Friend Shared Function ResourceText05() As String
            Return TextEncoding.GetString(EncodedBytes, 1976, 204)
        End Function
        Friend Shared Function ResourceText06() As String
            Return TextEncoding.GetString(EncodedBytes, 1712, 174)
        End Function
        Friend Shared Function ResourceText07() As String
            Return TextEncoding.GetString(EncodedBytes, 180, 6)
        End Function
        Friend Shared Function ResourceText08() As String
            Return TextEncoding.GetString(EncodedBytes, 1652, 52)
        End Function
        Friend Shared Function ResourceText09() As String
            Return TextEncoding.GetString(EncodedBytes, 812, 54)
        End Function
        Friend Shared Function ResourceText10() As String
            Return TextEncoding.GetString(EncodedBytes, 12, 126)
        End Function
        Friend Shared Function ResourceText11() As String
            Return TextEncoding.GetString(EncodedBytes, 898, 136)
        End Function
        Friend Shared Function ResourceText12() As String
            Return TextEncoding.GetString(EncodedBytes, 2764, 50)
        End Function
        Friend Shared Function ResourceText13() As String
            Return TextEncoding.GetString(EncodedBytes, 2190, 22)
        End Function
        Friend Shared Function ResourceText14() As String
            ' Offset 0 with 12 bytes returns the first 6 characters of the buffer.
            Return TextEncoding.GetString(EncodedBytes, 0, 12)
        End Function
        Friend Shared Function ResourceText15() As String
            Return TextEncoding.GetString(EncodedBytes, 2972, 14)
        End Function
        Friend Shared Function ResourceText16() As String
            Return TextEncoding.GetString(EncodedBytes, 880, 2)
        End Function
        Friend Shared Function ResourceText17() As String
            Return TextEncoding.GetString(EncodedBytes, 2814, 24)
        End Function
        Friend Shared Function ResourceText18() As String
            Return TextEncoding.GetString(EncodedBytes, 496, 14)
        End Function
        Friend Shared Function ResourceText19() As String
            ' Spans bytes 492 to 511, which contains ResourceText18's range of 496 to 509, so the
            ' two strings share 7 characters.
            Return TextEncoding.GetString(EncodedBytes, 492, 20)
        End Function
        Friend Shared Function ResourceText20() As String
            Return TextEncoding.GetString(EncodedBytes, 214, 20)
        End Function
        Friend Shared Function ResourceText21() As String
            Return TextEncoding.GetString(EncodedBytes, 136, 2)
        End Function
        Friend Shared Function ResourceText22() As String
            Return TextEncoding.GetString(EncodedBytes, 2242, 94)
        End Function
        Friend Shared Function ResourceText23() As String
            Return TextEncoding.GetString(EncodedBytes, 1536, 6)
        End Function
        Friend Shared Function ResourceText24() As String
            Return TextEncoding.GetString(EncodedBytes, 1144, 152)
        End Function
        Friend Shared Function ResourceText25() As String
            Return TextEncoding.GetString(EncodedBytes, 148, 28)
        End Function
        Friend Shared Function ResourceText26() As String
            Return TextEncoding.GetString(EncodedBytes, 2846, 42)
        End Function
        Friend Shared Function ResourceText27() As String
            Return TextEncoding.GetString(EncodedBytes, 176, 4)
        End Function
        Friend Shared Function ResourceText28() As String
            Return TextEncoding.GetString(EncodedBytes, 1542, 48)
        End Function
        Friend Shared Function ResourceText29() As String
            ' Ends at byte 3064 (3042 + 22), the highest end offset of any accessor, so the
            ' unpacked buffer must be at least that long or GetString throws.
            Return TextEncoding.GetString(EncodedBytes, 3042, 22)
        End Function
        Friend Shared Function ResourceText30() As String
            Return TextEncoding.GetString(EncodedBytes, 2212, 30)
        End Function
        Friend Shared Function ResourceText31() As String
            Return TextEncoding.GetString(EncodedBytes, 2212, 24)
        End Function
        Friend Shared Function ResourceText32() As String
            Return TextEncoding.GetString(EncodedBytes, 2180, 10)
        End Function
        Friend Shared Function ResourceText33() As String
            Return TextEncoding.GetString(EncodedBytes, 866, 14)
        End Function
        Friend Shared Function ResourceText34() As String
            Return TextEncoding.GetString(EncodedBytes, 1296, 12)
        End Function
        Friend Shared Function ResourceText35() As String
            Return TextEncoding.GetString(EncodedBytes, 1058, 16)
        End Function
        Friend Shared Function ResourceText36() As String
            Return TextEncoding.GetString(EncodedBytes, 882, 16)
        End Function
        Friend Shared Function ResourceText37() As String
            Return TextEncoding.GetString(EncodedBytes, 580, 14)
        End Function
        Friend Shared Function ResourceText38() As String
            Return TextEncoding.GetString(EncodedBytes, 310, 16)
        End Function
        Friend Shared Function ResourceText39() As String
            Return TextEncoding.GetString(EncodedBytes, 186, 28)
        End Function
        Friend Shared Function ResourceText40() As String
            Return TextEncoding.GetString(EncodedBytes, 2636, 4)
        End Function
        Friend Shared Function ResourceText41() As String
            Return TextEncoding.GetString(EncodedBytes, 2634, 2)
        End Function
        Friend Shared Function ResourceText42() As String
            Return TextEncoding.GetString(EncodedBytes, 2950, 6)
        End Function
        Friend Shared Function ResourceText43() As String
            Return TextEncoding.GetString(EncodedBytes, 2838, 8)
        End Function
        Friend Shared Function ResourceText44() As String
            Return TextEncoding.GetString(EncodedBytes, 812, 2)
        End Function
        Friend Shared Function ResourceText45() As String
            Return TextEncoding.GetString(EncodedBytes, 2574, 2)
        End Function
        Friend Shared Function ResourceText46() As String
            ' Covers ResourceText41 (2634, 2 bytes) followed by ResourceText40 (2636, 4 bytes), so
            ' it returns exactly those two strings joined.
            Return TextEncoding.GetString(EncodedBytes, 2634, 6)
        End Function
        Friend Shared Function ResourceText47() As String
            Return TextEncoding.GetString(EncodedBytes, 1946, 30)
        End Function
        Friend Shared Function ResourceText48() As String
            Return TextEncoding.GetString(EncodedBytes, 2336, 34)
        End Function
        Friend Shared Function ResourceText49() As String
            Return TextEncoding.GetString(EncodedBytes, 1480, 56)
        End Function
        Friend Shared Function ResourceText50() As String
            Return TextEncoding.GetString(EncodedBytes, 578, 2)
        End Function
        Friend Shared Function ResourceText51() As String
            Return TextEncoding.GetString(EncodedBytes, 404, 88)
        End Function
        Friend Shared Function ResourceText52() As String
            Return TextEncoding.GetString(EncodedBytes, 2640, 124)
        End Function
        Friend Shared Function ResourceText53() As String
            Return TextEncoding.GetString(EncodedBytes, 234, 76)
        End Function
        Friend Shared Function ResourceText54() As String
            Return TextEncoding.GetString(EncodedBytes, 2370, 136)
        End Function
        Friend Shared Function ResourceText55() As String
            Return TextEncoding.GetString(EncodedBytes, 138, 10)
        End Function
        Friend Shared Function ResourceText56() As String
            Return TextEncoding.GetString(EncodedBytes, 2986, 56)
        End Function
        Friend Shared Function ResourceText57() As String
            Return TextEncoding.GetString(EncodedBytes, 362, 42)
        End Function
        Friend Shared Function ResourceText58() As String
            Return TextEncoding.GetString(EncodedBytes, 746, 66)
        End Function
        Friend Shared Function ResourceText59() As String
            Return TextEncoding.GetString(EncodedBytes, 1074, 32)
        End Function
        Friend Shared Function ResourceText60() As String
            Return TextEncoding.GetString(EncodedBytes, 1886, 60)
        End Function
        Friend Shared Function ResourceText61() As String
            Return TextEncoding.GetString(EncodedBytes, 668, 78)
        End Function
        Friend Shared Function ResourceText62() As String
            Return TextEncoding.GetString(EncodedBytes, 2888, 62)
        End Function
        Friend Shared Function ResourceText63() As String
            Return TextEncoding.GetString(EncodedBytes, 1590, 62)
        End Function
        Friend Shared Function ResourceText64() As String
            Return TextEncoding.GetString(EncodedBytes, 512, 66)
        End Function
        Friend Shared Function ResourceText65() As String
            Return TextEncoding.GetString(EncodedBytes, 1034, 24)
        End Function
        Friend Shared Function ResourceText66() As String
            Return TextEncoding.GetString(EncodedBytes, 2526, 108)
        End Function
        Friend Shared Function ResourceText67() As String
            Return TextEncoding.GetString(EncodedBytes, 326, 36)
        End Function
        Friend Shared Function ResourceText68() As String
            Return TextEncoding.GetString(EncodedBytes, 2506, 20)
        End Function
        Friend Shared Function ResourceText69() As String
            Return TextEncoding.GetString(EncodedBytes, 594, 74)
        End Function
        Friend Shared Function ResourceText70() As String
            Return TextEncoding.GetString(EncodedBytes, 2956, 16)
        End Function
        Friend Shared Function ResourceText71() As String
            Return TextEncoding.GetString(EncodedBytes, 1106, 38)
        End Function

        ''' <summary>
        ''' Runs once, before the first use of any shared member, and assigns EncodedBytes before
        ''' TextEncoding. If UnpackData throws, type initialization fails and every later accessor
        ''' call throws TypeInitializationException.
        ''' </summary>
        Shared Sub New()
            EncodedBytes = UnpackData(New Byte() {3, 20, 6, 0, 0, 248, 11, 0, 0, 0, 128, 128, 160, 116, 0, 97, 0, 114, 0, 103, 0, 101, 0, 116, 0, 84, 0, 104, 32, 32, 0, 73, 0, 78, 0, 83, 56, 65, 0, 76, 0, 76, 146, 2, 84, 0, 4, 16, 213, 0, 69, 0, 32, 0, 102, 0, 105, 0, 108, 10, 9, 39, 0, 123, 0, 48, 0, 125, 0, 39, 88, 100, 0, 111, 80, 115, 40, 110, 40, 116, 32, 170, 69, 85, 196, 99, 32, 110, 73, 1, 97, 192, 110, 64, 134, 11, 49, 146, 11, 105, 0, 110, 33, 1, 111, 217, 1, 109, 241, 1, 116, 136, 111, 72, 46, 0, 99, 105, 1, 111, 0, 115, 41, 1, 0, 98, 213, 170, 32, 0, 40, 0, 120, 0, 54, 0, 52, 232, 69, 0, 100, 136, 150, 9, 41, 72, 118, 81, 2, 111, 201, 2, 70, 96, 14, 35, 69, 184, 116, 224, 110, 248, 105, 27, 85, 171, 215, 138, 30, 14, 39, 46, 145, 2, 134, 29, 123, 0, 50, 241, 1, 69, 201, 1, 114, 120, 114, 17, 1, 119, 169, 3, 150, 50, 114, 232, 97, 153, 1, 32, 193, 2, 14, 64, 158, 57, 6, 43, 32, 208, 112, 144, 85, 197, 234, 162, 6, 50, 109, 48, 100, 48, 77, 10, 2, 105, 33, 3, 105, 56, 100, 0, 77, 41, 3, 6, 20, 32, 40, 101, 25, 2, 115, 64, 6, 85, 134, 50, 69, 80, 76, 0, 41, 89, 5, 115, 20, 20, 169, 214, 0, 86, 96, 108, 225, 2, 100, 0, 67, 0, 117, 160, 116, 33, 1, 109, 0, 80, 105, 2, 111, 0, 6, 25, 114, 17, 2, 121, 169, 5, 114, 138, 4, 182, 42, 97, 200, 115, 248, 86, 226, 209, 218, 103, 193, 4, 134, 38, 103, 41, 3, 115, 33, 1, 109, 0, 134, 82, 114, 0, 121, 17, 1, 134, 56, 158, 18, 6, 47, 98, 0, 106, 145, 2, 99, 105, 1, 134, 35, 70, 65, 7, 77, 64, 6, 126, 88, 89, 2, 170, 171, 53, 234, 71, 169, 1, 97, 224, 104, 97, 1, 99, 129, 1, 134, 127, 134, 110, 101, 96, 99, 153, 4, 97, 177, 1, 142, 50, 70, 177, 2, 114, 138, 26, 134, 120, 40, 0, 71, 73, 3, 70, 9, 1, 47, 49, 3, 14, 81, 17, 109, 117, 181, 6, 97, 100, 0, 85, 200, 97, 0, 98, 57, 7, 101, 129, 2, 134, 56, 32, 113, 7, 158, 8, 32, 249, 1, 118, 10, 66, 117, 24, 150, 118, 6, 9, 111, 121, 1, 112, 153, 1, 110, 136, 6, 33, 74, 215, 170, 182, 162, 48, 6, 58, 6, 28, 80, 49, 2, 111, 17, 3, 134, 126, 114, 224, 112, 64, 105, 97, 1, 32, 185, 4, 120, 1, 3, 6, 44, 116, 10, 48, 134, 52, 111, 89, 4, 112, 249, 1, 40, 0, 74, 121, 5, 69, 173, 119, 193, 181, 177, 2, 41, 160, 155, 86, 1, 112, 169, 3, 111, 41, 1, 14, 110, 6, 28, 6, 86, 116, 129, 1, 6, 48, 6, 4, 112, 57, 1, 116, 0, 45, 0, 95, 168, 134, 9, 6, 27, 118, 145, 2, 100, 72, 6, 43, 115, 181, 182, 237, 214, 97, 2, 101, 9, 9, 83, 97, 2, 14, 6, 83, 72, 97, 16, 134, 11, 83, 248, 30, 97, 92, 185, 4, 6, 58, 109, 1, 1, 6, 57, 115, 161, 13, 142, 157, 215, 2, 187, 1, 105, 138, 59, 150, 220, 102, 177, 4, 117, 233, 5, 190, 110, 116, 149, 100, 217, 3, 6, 45, 158, 179, 134, 3, 134, 40, 97, 73, 6, 108, 137, 2, 158, 92, 6, 13, 108, 225, 2, 6, 52, 46, 0, 66, 9, 8, 116, 9, 6, 134, 131, 134, 138, 66, 225, 10, 80, 129, 7, 75, 169, 2, 121, 0, 106, 219, 106, 173, 119, 129, 1, 114, 176, 115, 217, 7, 38, 178, 85, 25, 2, 6, 16, 73, 241, 1, 14, 74, 65, 241, 7, 6, 96, 116, 1, 1, 101, 88, 117, 200, 134, 134, 109, 185, 4, 67, 17, 2, 134, 109, 107, 138, 65, 112, 181, 197, 170, 213, 201, 10, 114, 217, 1, 103, 177, 5, 6, 121, 40, 88, 134, 248, 50, 105, 17, 48, 0, 55, 201, 5, 134, 2, 49, 56, 32, 233, 12, 121, 241, 2, 112, 184, 6, 226, 83, 57, 2, 102, 129, 5, 119, 80, 117, 84, 245, 237, 134, 150, 32, 89, 11, 121, 41, 2, 14, 26, 11, 138, 4, 80, 0, 118, 128, 32, 177, 16, 116, 217, 2, 46, 89, 4, 65, 241, 1, 108, 32, 158, 28, 6, 10, 134, 15, 11, 116, 4, 114, 192, 6, 113, 65, 185, 6, 6, 127, 253, 224, 234, 221, 11, 160, 4, 32, 185, 1, 6, 9, 6, 86, 182, 180, 158, 141, 134, 13, 46, 0, 13, 0, 10, 10, 1, 43, 68, 5, 14, 87, 108, 161, 2, 119, 25, 1, 110, 193, 18, 6, 190, 158, 160, 134, 156, 99, 177, 1, 134, 4, 134, 16, 32, 137, 5, 247, 250, 143, 206, 6, 225, 27, 210, 4, 27, 14, 4, 110, 147, 58, 0, 6, 21, 134, 168, 43, 166, 4, 58, 10, 30, 69, 113, 10, 6, 255, 107, 52, 4, 142, 127, 134, 104, 6, 126, 14, 34, 150, 223, 134, 167, 49, 0, 46, 129, 5, 86, 41, 6, 6, 126, 134, 11, 46, 0, 91, 36, 4, 168, 186, 246, 197, 46, 0, 82, 9, 8, 115, 41, 3, 117, 145, 1, 99, 10, 3, 80, 56, 11, 172, 4, 158, 69, 78, 96, 116, 17, 3, 6, 78, 107, 153, 5, 134, 225, 134, 20, 6, 53, 27, 88, 4, 40, 41, 14, 78, 0, 71, 73, 9, 69, 187, 235, 239, 174, 27, 68, 49, 1, 99, 0, 75, 153, 8, 84, 49, 2, 6, 146, 115, 233, 6, 142, 171, 30, 210, 92, 41, 7, 6, 255, 119, 7, 202, 0, 99, 249, 3, 101, 193, 9, 30, 82, 134, 85, 22, 93, 155, 150, 1, 62, 74, 142, 59, 117, 161, 13, 6, 199, 163, 69, 191, 237, 134, 189, 107, 88, 5, 80, 0, 68, 9, 6, 41, 138, 207, 11, 166, 5, 100, 10, 29, 97, 0, 72, 32, 110, 49, 11, 134, 136, 134, 121, 27, 0, 4, 247, 6, 78, 1, 134, 204, 116, 49, 4, 11, 250, 6, 118, 154, 168, 54, 64, 32, 81, 15, 134, 75, 94, 173, 214, 214, 100, 97, 8, 142, 43, 139, 246, 7, 14, 175, 84, 25, 1, 116, 121, 14, 101, 137, 8, 6, 84, 103, 121, 1, 97, 137, 4, 68, 201, 3, 134, 64, 71, 17, 1, 116, 9, 16, 6, 133, 105, 9, 4, 22, 6, 67, 217, 15, 86, 97, 23, 85, 99, 139, 132, 11, 254, 6, 105, 1, 1, 58, 225, 9, 115, 81, 13, 112, 65, 24, 6, 162, 116, 0, 64, 89, 15, 59, 56, 4, 46, 153, 23, 11, 124, 5, 32, 160, 32, 0, 87, 89, 1, 98, 0, 6, 13, 119, 0, 119, 0, 218, 189, 239, 219, 119, 241, 9, 118, 170, 193, 11, 196, 8, 109, 193, 10, 11, 26, 9, 43, 108, 8, 80, 105, 2, 14, 231, 134, 191, 134, 64, 115, 1, 2, 6, 241, 6, 28, 46, 241, 62, 140, 111, 105, 20, 59, 140, 7, 11, 34, 4, 134, 70, 174, 195, 87, 49, 4, 134, 121, 111, 73, 2, 182, 35, 218, 245, 115, 81, 2, 150, 30, 83, 113, 2, 6, 198, 101, 97, 4, 142, 232, 150, 6, 46, 0, 100, 241, 3, 108, 0, 65, 177, 21, 121, 105, 3, 38, 148, 79, 41, 13, 11, 94, 6, 6, 26, 73, 232, 97, 33, 18, 11, 214, 6, 38, 9, 85, 169, 170, 214, 11, 226, 4, 40, 25, 3, 77, 217, 9, 44, 1, 1, 87, 233, 9, 70, 0, 134, 2, 80, 129, 5, 68, 154, 2, 80, 138, 2, 84, 33, 10, 77, 138, 2, 68, 97, 16, 87, 192, 6, 72, 99, 89, 15, 34, 88, 238, 255, 109, 245, 34, 33, 1, 155, 14, 1, 87, 4, 115, 0, 32, 185, 16, 11, 224, 8, 11, 6, 6, 11, 168, 5, 134, 51, 43, 10, 5, 38, 25, 27, 138, 9, 134, 143, 22, 208, 27, 42, 8, 134, 174, 97, 33, 8, 11, 152, 8, 114, 50, 156, 150, 84, 115, 65, 41, 108, 57, 25, 120, 121, 3, 134, 70, 43, 48, 5, 173, 189, 175, 186, 11, 210, 7, 105, 1, 2, 6, 31, 86, 249, 8, 114, 144, 14, 4, 41, 25, 31, 6, 87, 11, 42, 9, 11, 130, 7, 73, 42, 91, 6, 167, 6, 42, 166, 93, 11, 98, 7, 84, 209, 19, 70, 217, 5, 41, 138, 78, 34, 225, 5, 27, 48, 11, 30, 10, 112, 171, 173, 87, 139, 41, 11, 22, 48, 87, 241, 9, 105, 65, 7, 101, 200, 142, 20, 69, 201, 7, 6, 52, 121, 33, 1, 110, 248, 134, 98, 11, 202, 10, 6, 42, 97, 154, 9, 77, 201, 2, 100, 56, 11, 42, 4, 99, 1, 1, 105, 0, 111, 0, 0, 0, 128, 0, 110, 0})
            TextEncoding = Encoding.Unicode
        End Sub

        ''' <summary>
        ''' Allocates exactly the unpacked length given in the header and lets UnpackInto fill it; a
        ''' header length of 0 yields an empty array.
        ''' </summary>
        Friend Shared Function UnpackData(ByVal packed As Byte()) As Byte()
            Dim result As Byte() = New Byte(ReadUnpackedLength(packed, 0) - 1) {}
            UnpackInto(packed, 0, result, 0)
            Return result
        End Function

        ''' <summary>
        ''' Lowest address goes into the lowest bits: bytes 0x34, 0x12 with count 2 give 0x1234 =
        ''' 4660. Any count outside 1 to 4 returns 0.
        ''' </summary>
        Friend Shared Function ReadLittleEndian(ByVal data As Byte(), ByVal offset As Integer, ByVal count As Integer) As UInteger
            Select Case count
                Case 4
                    Return CUInt(data(offset)) + (CUInt(data(offset + 1)) << 8) + (CUInt(data(offset + 2)) << 16) + (CUInt(data(offset + 3)) << 24)
                Case 3
                    Return CUInt(data(offset)) + (CUInt(data(offset + 1)) << 8) + (CUInt(data(offset + 2)) << 16)
                Case 2
                    Return CUInt(data(offset)) + (CUInt(data(offset + 1)) << 8)
                Case 1
                    Return data(offset)
            End Select
            Return 0UI
        End Function

        ''' <summary>
        ''' Copies one byte at a time from low to high index. When source and destination are the
        ''' same array and the gap is smaller than count, bytes written early are read again later,
        ''' so distance 1 with count 5 repeats one byte five times. DecompressLzBlock relies on
        ''' this, and Array.Copy, which keeps the original overlapping bytes, would give different
        ''' output.
        ''' </summary>
        Friend Shared Sub CopyBytes(ByVal source As Byte(), ByVal sourceIndex As Integer, ByVal destination As Byte(), ByVal destinationIndex As Integer, ByVal count As Integer)
            For index As Integer = 0 To count - 1
                destination(destinationIndex + index) = source(sourceIndex + index)
            Next
        End Sub

        ''' <summary>
        ''' A first 32-bit word equal to 961696590 marks a 32-byte header that holds the unpacked
        ''' length at byte 12. Otherwise bit 1 of the flag byte selects 4-byte or 1-byte length
        ''' fields, with the packed length right after the flag byte and the unpacked length after
        ''' that, hence offset + size + 1.
        ''' </summary>
        Friend Shared Function ReadUnpackedLength(ByVal data As Byte(), ByVal offset As Integer) As Integer
            If ReadLittleEndian(data, offset, 4) <> 961696590UI Then
                Dim size As Integer = If((data(offset) And 2) = 2, 4, 1)
                Dim value As UInteger = ReadLittleEndian(data, offset + size + 1, size)
                ' Example: header bytes 1, 40, 64 give size 1, and the unpacked length is read
                ' from byte 2 as 64.
                Return CInt(value And (UInteger.MaxValue >> ((4 - size) * 8)))
            End If
            Return CInt(ReadLittleEndian(data, offset + 12, 4))
        End Function

        ''' <summary>
        ''' Uses the same layouts as ReadUnpackedLength but reads the packed length: byte 8 of the
        ''' 32-byte header, or the field right after the flag byte; header bytes 1, 40, 64 give 40.
        ''' </summary>
        Friend Shared Function ReadPackedLength(ByVal data As Byte(), ByVal offset As Integer) As Integer
            If ReadLittleEndian(data, offset, 4) <> 961696590UI Then
                Dim size As Integer = If((data(offset) And 2) = 2, 4, 1)
                Dim value As UInteger = ReadLittleEndian(data, offset + 1, size)
                Return CInt(value And (UInteger.MaxValue >> ((4 - size) * 8)))
            End If
            Return CInt(ReadLittleEndian(data, offset + 8, 4))
        End Function

        ''' <summary>
        ''' Writes exactly length bytes from destinationIndex. A 32-bit control word gives one flag
        ''' per item, consumed from the low bit up: 0 means a literal byte, and 1 means a
        ''' back-reference or fill run whose kind comes from the token's low bits. Control is
        ''' reloaded when it has shifted down to exactly 1, so its top bit acts as the end marker. A
        ''' literal-only tail loop handles the last bytes.
        ''' </summary>
        Friend Shared Sub DecompressLzBlock(ByVal source As Byte(), ByVal sourceIndex As Integer, ByVal packedLength As Integer, ByVal destination As Byte(), ByVal destinationIndex As Integer, ByVal length As Integer)
            Dim sourcePos As Integer = sourceIndex
            Dim destPos As Integer = destinationIndex
            Dim destEnd As Integer = destinationIndex + length
            ' Keeps the main loop out of the final 3 output bytes, where the 4-byte speculative
            ' literal copy would pass destEnd.
            Dim destLimit As Integer = destEnd - 3
            Dim control As UInteger = 1UI
            If packedLength = 0 OrElse length = 0 Then
                Return
            End If
            ' Outputs of 3 bytes or fewer skip the 4-byte control word, and each byte is copied as
            ' a literal.
            If destPos >= destLimit Then
                sourcePos += 4
                While destPos < destEnd
                    destination(destPos) = source(sourcePos)
                    destPos += 1
                    sourcePos += 1
                End While
                Return
            End If
            Do
                If control = 1UI Then
                    control = ReadLittleEndian(source, sourcePos, 4)
                    sourcePos += 4
                End If
                ' Four source bytes are read whatever the token size; only the token's own length
                ' is later added to sourcePos.
                Dim word As UInteger = ReadLittleEndian(source, sourcePos, 4)
                If (control And 1UI) = 1UI Then
                    control >>= 1
                    Dim distance As UInteger
                    ' Low bits 00 form a 1-byte token whose upper six bits are the distance (0 to
                    ' 63), and it copies 3 bytes; token 12 gives distance 3.
                    If (word And 3UI) = 0UI Then
                        distance = (word And 255UI) >> 2
                        CopyBytes(destination, destPos - CInt(distance), destination, destPos, 3)
                        destPos += 3
                        sourcePos += 1
                    ElseIf (word And 2UI) = 0UI Then
                        distance = (word And 65535UI) >> 2
                        CopyBytes(destination, destPos - CInt(distance), destination, destPos, 3)
                        destPos += 3
                        sourcePos += 2
                    Else
                        Dim count As UInteger
                        ' Low bits 10 form a 2-byte token with a 10-bit distance in bits 6 to 15
                        ' and a count of 3 to 18 from bits 2 to 5. For word 326, distance is 326
                        ' >> 6 = 5 and count is ((326 >> 2) And 15) + 3 = 4.
                        If (word And 1UI) = 0UI Then
                            distance = (word And 65535UI) >> 6
                            count = ((word >> 2) And 15UI) + 3UI
                            CopyBytes(destination, destPos - CInt(distance), destination, destPos, CInt(count))
                            destPos += CInt(count)
                            sourcePos += 2
                        ElseIf (word And 4UI) = 0UI Then
                            distance = (word And 16777215UI) >> 8
                            count = ((word >> 3) And 31UI) + 3UI
                            CopyBytes(destination, destPos - CInt(distance), destination, destPos, CInt(count))
                            destPos += CInt(count)
                            sourcePos += 3
                        ElseIf (word And 8UI) = 0UI Then
                            distance = word >> 15
                            If distance <> 0UI Then
                                count = ((word >> 4) And 2047UI) + 3UI
                                sourcePos += 4
                            Else
                                count = ReadLittleEndian(source, sourcePos + 4, 4)
                                distance = ReadLittleEndian(source, sourcePos + 8, 4)
                                sourcePos += 12
                            End If
                            CopyBytes(destination, destPos - CInt(distance), destination, destPos, CInt(count))
                            destPos += CInt(count)
                        Else
                            ' Low bits 1111 form a run of one byte value taken from bits 16 to 23,
                            ' with a 12-bit count in bits 4 to 15 and no +3 bias. A count of 0
                            ' means a 32-bit count follows, giving a 7-byte token instead of 3.
                            Dim fill As Byte = CByte((word >> 16) And 255UI)
                            count = (word >> 4) And 4095UI
                            If count <> 0UI Then
                                sourcePos += 3
                            Else
                                count = ReadLittleEndian(source, sourcePos + 3, 4)
                                sourcePos += 7
                            End If
                            ' A Long index lets the loop cover any UInteger count without
                            ' converting it to Integer.
                            For index As Long = 0 To CLng(count) - 1
                                destination(destPos) = fill
                                destPos += 1
                            Next
                        End If
                    End If
                Else
                    ' The literal path copies 4 bytes at once but keeps only as many as there are
                    ' consecutive 0 flags; the next item overwrites the rest.
                    CopyBytes(source, sourcePos, destination, destPos, 4)
                    ' Bit 0 is clear on this path, so advance counts the trailing zero flags in
                    ' the low 4 bits and is 1 to 4. Example: low bits 0100 give 4, then 2 (even),
                    ' then 1 (odd), so advance is 2, and the third flag is a reference.
                    Dim literal As Integer = CInt(control And 15UI)
                    Dim advance As Integer = 0
                    If literal Mod 2 = 0 Then
                        literal \= 2
                        If literal Mod 2 > 0 Then
                            advance = 1
                        Else
                            literal \= 2
                            advance = If(literal Mod 2 > 0, 2, If(literal = 0, 4, 3))
                        End If
                    End If
                    destPos += advance
                    sourcePos += advance
                    ' Shifting by advance consumes exactly the flags used by the literals just
                    ' kept.
                    control >>= advance
                    If destPos >= destLimit Then
                        Exit Do
                    End If
                End If
            Loop
            ' In the tail every remaining byte is a literal. When control runs out, the next
            ' control word is skipped unread and control is set to 2^31, which supplies 31 flags
            ' before it reaches 1 again.
            While destPos < destEnd
                If control = 1UI Then
                    sourcePos += 4
                    control = 2147483648UI
                End If
                If 1 > destinationIndex + length - destPos Then
                    Return
                End If
                destination(destPos) = source(sourcePos)
                destPos += 1
                sourcePos += 1
                control >>= 1
            End While
        End Sub

        ''' <summary>
        ''' Returns the number of bytes written, or 0 for an empty length or an unrecognised header.
        ''' In the 32-byte layout, a value of 1 at byte 16 means the data is compressed, and any
        ''' other value means it is stored raw after the header.
        ''' </summary>
        Friend Shared Function UnpackInto(ByVal source As Byte(), ByVal sourceIndex As Integer, ByVal destination As Byte(), ByVal destinationIndex As Integer) As Integer
            Dim packedLength As Integer = ReadPackedLength(source, sourceIndex)
            Dim length As Integer = ReadUnpackedLength(source, sourceIndex)
            If length = 0 Then
                Return 0
            End If
            If ReadLittleEndian(source, sourceIndex, 4) = 961696590UI Then
                If ReadLittleEndian(source, sourceIndex + 16, 4) <> 1UI Then
                    CopyBytes(source, sourceIndex + 32, destination, destinationIndex, length)
                Else
                    DecompressLzBlock(source, sourceIndex + 32, packedLength, destination, destinationIndex, length)
                End If
                Return length
            End If
            ' In the small layout the upper six bits of the flag byte must be 0, bit 1 selects
            ' 4-byte length fields and bit 0 selects compression. The header is the flag byte plus
            ' two length fields: 3 bytes, or 9 with 4-byte fields.
            If (source(sourceIndex) And 252) = 0 Then
                Dim size As Integer = If((source(sourceIndex) And 2) = 2, 4, 1)
                Dim headerLength As Integer = 2 * size + 1
                If (source(sourceIndex) And 1) = 1 Then
                    DecompressLzBlock(source, sourceIndex + headerLength, packedLength, destination, destinationIndex, length)
                Else
                    CopyBytes(source, sourceIndex + headerLength, destination, destinationIndex, length)
                End If
                Return length
            End If
            ' Any other first byte is not read as a format, and nothing is written.
            Return 0
        End Function

    End Class
End Namespace
