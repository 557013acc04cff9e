' Turns fixed byte ranges of one shared array into strings on demand: every DecodeAt member passes
' a literal start offset and byte count on EncodedData to TextEncoding.GetString and returns the
' decoded text without storing it. The two Shared ReadOnly fields are the only state. They can
' only be assigned during type initialization, and every member reads both of them, so no member
' depends on another and calls may come in any order. Ranges may nest, overlap or sit back to
' back, so one byte can feed several results, and replacing the array contents or the encoding
' changes all of those results together.
Namespace App.Strings
Partial Friend NotInheritable Class StringTable
    ''' <summary>
    ''' Each DecodeAt&lt;offset&gt;Len&lt;count&gt; member passes exactly the two numbers in its
    ''' name to GetString, so the name and the arguments must always change together.
    ''' </summary>
    Friend Shared ReadOnly EncodedData As Byte()
    ''' <summary>
    ''' This must be the encoding the data block was written with. Under any other encoding the same
    ''' byte ranges give different text, and a count that ends on a character boundary in one
    ''' encoding can split a character in another.
    ''' </summary>
    Friend Shared ReadOnly TextEncoding As System.Text.Encoding

    ''' <summary>
    ''' Worked example: offset 14100 with count 18 reads bytes 14100 through 14117, so EncodedData
    ''' must hold at least 14118 bytes.
    ''' </summary>
    Friend Shared Function DecodeAt14100Len18() As String
        ' Nothing is cached here, so every call decodes the bytes again.
        Return TextEncoding.GetString(EncodedData, 14100, 18)
    End Function
    ''' <summary>
    ''' Bytes 13942 to 13955. The shorter DecodeAt13942Len8 result is a prefix of this one only when
    ''' byte 13950 starts a character under TextEncoding. If a character straddles bytes 13949 and
    ''' 13950, the shorter result ends in whatever the decoder fallback of TextEncoding produces for
    ''' the partial bytes.
    ''' </summary>
    Friend Shared Function DecodeAt13942Len14() As String
        ' GetString checks the range before it decodes anything. A negative offset or count, or an
        ' offset plus count beyond EncodedData.Length, throws ArgumentOutOfRangeException, and a
        ' Nothing array throws ArgumentNullException. An array that is too short therefore fails
        ' only when a member reaching past its end is called, not when the type loads.
        Return TextEncoding.GetString(EncodedData, 13942, 14)
    End Function
    ''' <summary>
    ''' Reads bytes 8384 to 8413. No other range here overlaps that span, so rewriting those bytes
    ''' changes only this result.
    ''' </summary>
    Friend Shared Function DecodeAt8384Len30() As String
        ' If TextEncoding is Nothing, this call throws NullReferenceException before any byte is
        ' read. Because the field is ReadOnly it can only be assigned during type initialization,
        ' so that state cannot be corrected by a later assignment.
        Return TextEncoding.GetString(EncodedData, 8384, 30)
    End Function
    ''' <summary>
    ''' Covers bytes 53000 to 53231 and ends 112 bytes before DecodeAt53344Len22 and
    ''' DecodeAt53344Len10 begin at 53344.
    ''' </summary>
    Friend Shared Function DecodeAt53000Len232() As String
        Return TextEncoding.GetString(EncodedData, 53000, 232)
    End Function
    ''' <summary>
    ''' Ends at byte 30697. Together with DecodeAt30656Len20 it covers 30656 to 30697 without a gap.
    ''' Decoding those 42 bytes in one call would match the two results joined together only if byte
    ''' 30676 starts a character.
    ''' </summary>
    Friend Shared Function DecodeAt30676Len22() As String
        Return TextEncoding.GetString(EncodedData, 30676, 22)
    End Function
    Friend Shared Function DecodeAt49840Len58() As String
        Return TextEncoding.GetString(EncodedData, 49840, 58)
    End Function
    ''' <summary>
    ''' Ends at byte 87779, 74 bytes before DecodeAt87854Len50 starts at 87854.
    ''' </summary>
    Friend Shared Function DecodeAt87696Len84() As String
        Return TextEncoding.GetString(EncodedData, 87696, 84)
    End Function
    ''' <summary>
    ''' Runs to byte 18905. With DecodeAt18848Len8 it forms one unbroken span from 18848 to 18905,
    ''' 58 bytes in all.
    ''' </summary>
    Friend Shared Function DecodeAt18856Len50() As String
        Return TextEncoding.GetString(EncodedData, 18856, 50)
    End Function
    Friend Shared Function DecodeAt36506Len32() As String
        Return TextEncoding.GetString(EncodedData, 36506, 32)
    End Function
    Friend Shared Function DecodeAt56234Len26() As String
        Return TextEncoding.GetString(EncodedData, 56234, 26)
    End Function
    ''' <summary>
    ''' Ends at byte 53365. The 12 bytes from 53354 to 53365 belong to this result alone, so editing
    ''' them changes only this string, while edits before 53354 also change DecodeAt53344Len10.
    ''' </summary>
    Friend Shared Function DecodeAt53344Len22() As String
        Return TextEncoding.GetString(EncodedData, 53344, 22)
    End Function
    ''' <summary>
    ''' Ends at byte 122109. DecodeAt121992Len30 ends at 122021, 66 bytes before this range starts,
    ''' so the two share no bytes.
    ''' </summary>
    Friend Shared Function DecodeAt122088Len22() As String
        Return TextEncoding.GetString(EncodedData, 122088, 22)
    End Function
    Friend Shared Function DecodeAt63700Len22() As String
        Return TextEncoding.GetString(EncodedData, 63700, 22)
    End Function
    ''' <summary>
    ''' Covers bytes 8916 to 8935. Bytes 8916 and 8917 are the only part that DecodeAt8918Len18 does
    ''' not also read. When byte 8918 starts a character and TextEncoding uses two-byte units such
    ''' as UTF-16, the two results differ by exactly one leading unit.
    ''' </summary>
    Friend Shared Function DecodeAt8916Len20() As String
        Return TextEncoding.GetString(EncodedData, 8916, 20)
    End Function
    ''' <summary>
    ''' Ends at byte 63123. With DecodeAt63054Len48 directly before it, this makes one run from
    ''' 63054 to 63123, 70 bytes long.
    ''' </summary>
    Friend Shared Function DecodeAt63102Len22() As String
        Return TextEncoding.GetString(EncodedData, 63102, 22)
    End Function
    Friend Shared Function DecodeAt102680Len16() As String
        Return TextEncoding.GetString(EncodedData, 102680, 16)
    End Function
    ''' <summary>
    ''' Ends at byte 62779. Together with DecodeAt62742Len16 it spans 62742 to 62779 with no gap.
    ''' DecodeAt62660Len16 stops at 62675, 66 bytes before that run begins.
    ''' </summary>
    Friend Shared Function DecodeAt62758Len22() As String
        Return TextEncoding.GetString(EncodedData, 62758, 22)
    End Function
    Friend Shared Function DecodeAt126280Len20() As String
        Return TextEncoding.GetString(EncodedData, 126280, 20)
    End Function
    ''' <summary>
    ''' Ends at byte 123903. DecodeAt123832Len30 stops at 123861, which leaves bytes 123862 to
    ''' 123895 read by neither range, 34 bytes.
    ''' </summary>
    Friend Shared Function DecodeAt123896Len8() As String
        Return TextEncoding.GetString(EncodedData, 123896, 8)
    End Function
    ''' <summary>
    ''' The last byte is 78355 and the next range starts at 78356, so these 18 bytes and the
    ''' following 124 form one run of 142 bytes, from 78338 to 78479.
    ''' </summary>
    Friend Shared Function DecodeAt78338Len18() As String
        Return TextEncoding.GetString(EncodedData, 78338, 18)
    End Function
    ''' <summary>
    ''' Ends at byte 106273, directly before DecodeAt106274Len30.
    ''' </summary>
    Friend Shared Function DecodeAt106256Len18() As String
        ' Appending DecodeAt106274Len30's result to this one gives the text of the 48-byte run
        ' 106256 to 106303 only if no character crosses the boundary at byte 106274.
        Return TextEncoding.GetString(EncodedData, 106256, 18)
    End Function
    Friend Shared Function DecodeAt62414Len14() As String
        Return TextEncoding.GetString(EncodedData, 62414, 14)
    End Function
    ''' <summary>
    ''' Reads 292 bytes, 61876 to 62167, so a change to any byte in that span alters this string.
    ''' DecodeAt62232Len30 starts 64 bytes after this range ends.
    ''' </summary>
    Friend Shared Function DecodeAt61876Len292() As String
        Return TextEncoding.GetString(EncodedData, 61876, 292)
    End Function
    ''' <summary>
    ''' Reads the first 10 of the 22 bytes that DecodeAt53344Len22 reads. Editing bytes 53344 to
    ''' 53353 changes both results.
    ''' </summary>
    Friend Shared Function DecodeAt53344Len10() As String
        ' The 10-byte cut ends at byte 53353. If TextEncoding encodes a character across that
        ' boundary, the last character here is incomplete and goes through the decoder fallback,
        ' while the 22-byte read of the same start still decodes that character whole.
        Return TextEncoding.GetString(EncodedData, 53344, 10)
    End Function
    ''' <summary>
    ''' Ends at byte 96505, 32 bytes before DecodeAt96538Len48 starts.
    ''' </summary>
    Friend Shared Function DecodeAt96470Len36() As String
        Return TextEncoding.GetString(EncodedData, 96470, 36)
    End Function
    ''' <summary>
    ''' Ends at byte 56905, 44 bytes before DecodeAt56950Len220 starts.
    ''' </summary>
    Friend Shared Function DecodeAt56870Len36() As String
        Return TextEncoding.GetString(EncodedData, 56870, 36)
    End Function
    ''' <summary>
    ''' Ends at byte 95041, 46 bytes before DecodeAt95088Len78 starts.
    ''' </summary>
    Friend Shared Function DecodeAt95010Len32() As String
        Return TextEncoding.GetString(EncodedData, 95010, 32)
    End Function
    ''' <summary>
    ''' Ends at byte 67749, 52 bytes before DecodeAt67802Len78 starts.
    ''' </summary>
    Friend Shared Function DecodeAt67706Len44() As String
        Return TextEncoding.GetString(EncodedData, 67706, 44)
    End Function
    Friend Shared Function DecodeAt63992Len20() As String
        Return TextEncoding.GetString(EncodedData, 63992, 20)
    End Function
    ''' <summary>
    ''' Spans bytes 64630 to 64689. The 22 bytes from 64668 to 64689 are the only ones that can be
    ''' edited without also changing DecodeAt64630Len38's result.
    ''' </summary>
    Friend Shared Function DecodeAt64630Len60() As String
        Return TextEncoding.GetString(EncodedData, 64630, 60)
    End Function
    Friend Shared Function DecodeAt106022Len38() As String
        Return TextEncoding.GetString(EncodedData, 106022, 38)
    End Function
    ''' <summary>
    ''' Bytes 3664 to 3671 are also read by DecodeAt3664Len30, so an edit here changes both results,
    ''' while edits from 3672 to 3693 change only the longer one.
    ''' </summary>
    Friend Shared Function DecodeAt3664Len8() As String
        Return TextEncoding.GetString(EncodedData, 3664, 8)
    End Function
    Friend Shared Function DecodeAt14928Len12() As String
        Return TextEncoding.GetString(EncodedData, 14928, 12)
    End Function
    ''' <summary>
    ''' Ends at byte 62757, directly before DecodeAt62758Len22.
    ''' </summary>
    Friend Shared Function DecodeAt62742Len16() As String
        Return TextEncoding.GetString(EncodedData, 62742, 16)
    End Function
    ''' <summary>
    ''' With DecodeAt39204Len20 directly before it, bytes 39204 to 39249 are read without a gap, 46
    ''' bytes in total.
    ''' </summary>
    Friend Shared Function DecodeAt39224Len26() As String
        Return TextEncoding.GetString(EncodedData, 39224, 26)
    End Function
    ''' <summary>
    ''' Ends at byte 125157. DecodeAt125178Len20 starts 20 bytes later, so bytes 125158 to 125177
    ''' lie between the two ranges.
    ''' </summary>
    Friend Shared Function DecodeAt125122Len36() As String
        Return TextEncoding.GetString(EncodedData, 125122, 36)
    End Function
    Friend Shared Function DecodeAt121992Len30() As String
        Return TextEncoding.GetString(EncodedData, 121992, 30)
    End Function
    Friend Shared Function DecodeAt121612Len32() As String
        Return TextEncoding.GetString(EncodedData, 121612, 32)
    End Function
    Friend Shared Function DecodeAt89544Len12() As String
        Return TextEncoding.GetString(EncodedData, 89544, 12)
    End Function
    ''' <summary>
    ''' Ends at byte 121899, 36 bytes before DecodeAt121936Len20 starts.
    ''' </summary>
    Friend Shared Function DecodeAt121878Len22() As String
        Return TextEncoding.GetString(EncodedData, 121878, 22)
    End Function
    Friend Shared Function DecodeAt121040Len24() As String
        Return TextEncoding.GetString(EncodedData, 121040, 24)
    End Function
    ''' <summary>
    ''' Covers the first 12 of the 22 bytes read by DecodeAt84680Len22, so an edit to bytes 84680 to
    ''' 84691 affects both.
    ''' </summary>
    Friend Shared Function DecodeAt84680Len12() As String
        Return TextEncoding.GetString(EncodedData, 84680, 12)
    End Function
    ''' <summary>
    ''' Ends at byte 84701. DecodeAt84722Len12 starts 20 bytes later, so this count could grow by at
    ''' most 20 before the two ranges share bytes.
    ''' </summary>
    Friend Shared Function DecodeAt84680Len22() As String
        Return TextEncoding.GetString(EncodedData, 84680, 22)
    End Function
    Friend Shared Function DecodeAt120644Len20() As String
        Return TextEncoding.GetString(EncodedData, 120644, 20)
    End Function
    Friend Shared Function DecodeAt75442Len22() As String
        Return TextEncoding.GetString(EncodedData, 75442, 22)
    End Function
    ''' <summary>
    ''' Ends at byte 97905, 176 bytes before DecodeAt98082Len12 starts.
    ''' </summary>
    Friend Shared Function DecodeAt97868Len38() As String
        Return TextEncoding.GetString(EncodedData, 97868, 38)
    End Function
    Friend Shared Function DecodeAt66188Len42() As String
        Return TextEncoding.GetString(EncodedData, 66188, 42)
    End Function
    ''' <summary>
    ''' Starts 76 bytes after DecodeAt16550Len34 ends at 16583, and runs to 16697.
    ''' </summary>
    Friend Shared Function DecodeAt16660Len38() As String
        Return TextEncoding.GetString(EncodedData, 16660, 38)
    End Function
    ''' <summary>
    ''' Starts 66 bytes after DecodeAt74548Len218 ends at 74765, and ends at 74843.
    ''' </summary>
    Friend Shared Function DecodeAt74832Len12() As String
        Return TextEncoding.GetString(EncodedData, 74832, 12)
    End Function
    ''' <summary>
    ''' Bytes 70688 and 70689 are what this read adds over DecodeAt70680Len8. Under a two-byte
    ''' encoding such as UTF-16 that is one extra unit; under a one-byte encoding it is two extra
    ''' characters.
    ''' </summary>
    Friend Shared Function DecodeAt70680Len10() As String
        Return TextEncoding.GetString(EncodedData, 70680, 10)
    End Function
    Friend Shared Function DecodeAt109226Len12() As String
        Return TextEncoding.GetString(EncodedData, 109226, 12)
    End Function
    ''' <summary>
    ''' Covers 218 bytes, 74548 to 74765. Because nothing is cached, every call decodes the whole
    ''' span again.
    ''' </summary>
    Friend Shared Function DecodeAt74548Len218() As String
        Return TextEncoding.GetString(EncodedData, 74548, 218)
    End Function
    Friend Shared Function DecodeAt40896Len12() As String
        Return TextEncoding.GetString(EncodedData, 40896, 12)
    End Function
    ''' <summary>
    ''' Bytes 71288 to 71319 hold two narrower reads. DecodeAt71288Len30 stops two bytes short, at
    ''' 71317, and DecodeAt71296Len24 skips the first 8 bytes. An edit at 71318 or 71319 therefore
    ''' changes this result and DecodeAt71296Len24, but not DecodeAt71288Len30.
    ''' </summary>
    Friend Shared Function DecodeAt71288Len32() As String
        Return TextEncoding.GetString(EncodedData, 71288, 32)
    End Function
    Friend Shared Function DecodeAt70106Len34() As String
        Return TextEncoding.GetString(EncodedData, 70106, 34)
    End Function
    Friend Shared Function DecodeAt69656Len24() As String
        Return TextEncoding.GetString(EncodedData, 69656, 24)
    End Function
    Friend Shared Function DecodeAt62232Len30() As String
        Return TextEncoding.GetString(EncodedData, 62232, 30)
    End Function
    ''' <summary>
    ''' Bytes 32484 to 32495 are the last 12 of DecodeAt32466Len30's range.
    ''' </summary>
    Friend Shared Function DecodeAt32484Len12() As String
        ' Under a two-byte encoding such as UTF-16, this range starts 18 bytes, or 9 units, into
        ' DecodeAt32466Len30. Its text is then the last 6 units of that string, provided no
        ' surrogate pair crosses byte 32484.
        Return TextEncoding.GetString(EncodedData, 32484, 12)
    End Function
    Friend Shared Function DecodeAt60386Len14() As String
        Return TextEncoding.GetString(EncodedData, 60386, 14)
    End Function
    ''' <summary>
    ''' Ends at byte 68943. The 12 bytes from 68944 to 68955 are read only by DecodeAt68928Len28.
    ''' </summary>
    Friend Shared Function DecodeAt68928Len16() As String
        Return TextEncoding.GetString(EncodedData, 68928, 16)
    End Function
    ''' <summary>
    ''' Ends at byte 69377. Bytes 69378 to 69389 are read only by DecodeAt69368Len22.
    ''' </summary>
    Friend Shared Function DecodeAt69368Len10() As String
        Return TextEncoding.GetString(EncodedData, 69368, 10)
    End Function
    ''' <summary>
    ''' Reads the first 38 of the 60 bytes of DecodeAt64630Len60, ending at byte 64667.
    ''' </summary>
    Friend Shared Function DecodeAt64630Len38() As String
        ' Ends at byte 64667. DecodeAt64608Len22 ends at 64629, directly before this range, so
        ' bytes 64608 to 64667 form one 60-byte run made of two adjacent reads.
        Return TextEncoding.GetString(EncodedData, 64630, 38)
    End Function
    ''' <summary>
    ''' Ends at byte 64629, directly before the two ranges that start at 64630.
    ''' </summary>
    Friend Shared Function DecodeAt64608Len22() As String
        Return TextEncoding.GetString(EncodedData, 64608, 22)
    End Function
    ''' <summary>
    ''' Bytes 352 to 363 are the last 12 of DecodeAt322Len42's range, 322 to 363.
    ''' </summary>
    Friend Shared Function DecodeAt352Len12() As String
        ' These 12 bytes start 30 bytes into DecodeAt322Len42. A character that crosses byte 352
        ' would be split here, yet it would decode whole in the longer result.
        Return TextEncoding.GetString(EncodedData, 352, 12)
    End Function
    ''' <summary>
    ''' Reads the first 30 of DecodeAt71288Len32's bytes. DecodeAt71296Len24 also lies inside that
    ''' range and ends at the same byte, 71319.
    ''' </summary>
    Friend Shared Function DecodeAt71288Len30() As String
        Return TextEncoding.GetString(EncodedData, 71288, 30)
    End Function
    ''' <summary>
    ''' Reads the first 8 of the 10 bytes of DecodeAt70680Len10.
    ''' </summary>
    Friend Shared Function DecodeAt70680Len8() As String
        Return TextEncoding.GetString(EncodedData, 70680, 8)
    End Function
    Friend Shared Function DecodeAt31062Len26() As String
        Return TextEncoding.GetString(EncodedData, 31062, 26)
    End Function
    ''' <summary>
    ''' Ends at byte 117237, directly before DecodeAt117238Len100.
    ''' </summary>
    Friend Shared Function DecodeAt117226Len12() As String
        Return TextEncoding.GetString(EncodedData, 117226, 12)
    End Function
    ''' <summary>
    ''' Ends at byte 113921, 24 bytes before DecodeAt113946Len46 starts.
    ''' </summary>
    Friend Shared Function DecodeAt113900Len22() As String
        Return TextEncoding.GetString(EncodedData, 113900, 22)
    End Function
    Friend Shared Function DecodeAt115402Len26() As String
        Return TextEncoding.GetString(EncodedData, 115402, 26)
    End Function
    Friend Shared Function DecodeAt68092Len24() As String
        Return TextEncoding.GetString(EncodedData, 68092, 24)
    End Function
    Friend Shared Function DecodeAt107630Len24() As String
        Return TextEncoding.GetString(EncodedData, 107630, 24)
    End Function
    Friend Shared Function DecodeAt107136Len24() As String
        Return TextEncoding.GetString(EncodedData, 107136, 24)
    End Function
    ''' <summary>
    ''' Bytes 71296 to 71319 are the last 24 of DecodeAt71288Len32's range, so the two share their
    ''' end.
    ''' </summary>
    Friend Shared Function DecodeAt71296Len24() As String
        ' Begins 8 bytes into both reads that start at 71288. It overlaps DecodeAt71288Len30 on
        ' bytes 71296 to 71317, which is 22 bytes.
        Return TextEncoding.GetString(EncodedData, 71296, 24)
    End Function
    Friend Shared Function DecodeAt67178Len50() As String
        Return TextEncoding.GetString(EncodedData, 67178, 50)
    End Function
    Friend Shared Function DecodeAt96792Len28() As String
        Return TextEncoding.GetString(EncodedData, 96792, 28)
    End Function
    ''' <summary>
    ''' Bytes 886 and 887 lie inside DecodeAt884Len6's range, 884 to 889.
    ''' </summary>
    Friend Shared Function DecodeAt886Len2() As String
        ' Reads two bytes, 886 and 887. Under a one-byte encoding that is two characters and under
        ' UTF-16 one code unit. Under UTF-8 it can be one or two characters, or part of a longer
        ' character that the decoder fallback handles.
        Return TextEncoding.GetString(EncodedData, 886, 2)
    End Function
    ''' <summary>
    ''' Ends at byte 83895, only 8 bytes before DecodeAt83904Len132 starts. Growing this count by
    ''' more than 8 would make the two ranges share bytes.
    ''' </summary>
    Friend Shared Function DecodeAt83862Len34() As String
        Return TextEncoding.GetString(EncodedData, 83862, 34)
    End Function
    ''' <summary>
    ''' The 42 bytes from 28322 to 28363 are read only here. The first 20 bytes are shared with
    ''' DecodeAt28302Len20.
    ''' </summary>
    Friend Shared Function DecodeAt28302Len62() As String
        Return TextEncoding.GetString(EncodedData, 28302, 62)
    End Function
    ''' <summary>
    ''' Ends at byte 76529. DecodeAt76398Len52 ends at 76449, which leaves 42 bytes between the two
    ''' ranges.
    ''' </summary>
    Friend Shared Function DecodeAt76492Len38() As String
        Return TextEncoding.GetString(EncodedData, 76492, 38)
    End Function
    Friend Shared Function DecodeAt83236Len24() As String
        Return TextEncoding.GetString(EncodedData, 83236, 24)
    End Function
    ''' <summary>
    ''' Starts 32 bytes after DecodeAt82504Len52 ends at 82555, and runs to 82659.
    ''' </summary>
    Friend Shared Function DecodeAt82588Len72() As String
        Return TextEncoding.GetString(EncodedData, 82588, 72)
    End Function
    ''' <summary>
    ''' Ends at byte 81655, 32 bytes before DecodeAt81688Len38 starts.
    ''' </summary>
    Friend Shared Function DecodeAt81612Len44() As String
        Return TextEncoding.GetString(EncodedData, 81612, 44)
    End Function
    ''' <summary>
    ''' Ends at byte 81047, 54 bytes before DecodeAt81102Len50 starts.
    ''' </summary>
    Friend Shared Function DecodeAt80942Len106() As String
        Return TextEncoding.GetString(EncodedData, 80942, 106)
    End Function
    ''' <summary>
    ''' Sits inside DecodeAt78356Len124 at bytes 78442 to 78451, 86 bytes from the start of that
    ''' range.
    ''' </summary>
    Friend Shared Function DecodeAt78442Len10() As String
        Return TextEncoding.GetString(EncodedData, 78442, 10)
    End Function
    ''' <summary>
    ''' Sits inside DecodeAt78356Len124 at bytes 78460 to 78477. That leaves the 8 bytes 78452 to
    ''' 78459 between this range and DecodeAt78442Len10, and the 2 bytes 78478 and 78479 before the
    ''' outer range ends.
    ''' </summary>
    Friend Shared Function DecodeAt78460Len18() As String
        Return TextEncoding.GetString(EncodedData, 78460, 18)
    End Function
    ''' <summary>
    ''' Bytes 78356 to 78479 contain DecodeAt78442Len10 (78442 to 78451) and DecodeAt78460Len18
    ''' (78460 to 78477). DecodeAt78338Len18 ends directly before this range, and DecodeAt78480Len48
    ''' begins directly after it.
    ''' </summary>
    Friend Shared Function DecodeAt78356Len124() As String
        ' Each call decodes all 124 bytes again, including the two inner spans that also have
        ' their own members. Raising the count above 124 would make this range overlap
        ' DecodeAt78480Len48, and lowering it would leave a gap before that range.
        Return TextEncoding.GetString(EncodedData, 78356, 124)
    End Function
    ''' <summary>
    ''' Ends at byte 45189, 24 bytes before DecodeAt45214Len28 starts.
    ''' </summary>
    Friend Shared Function DecodeAt45180Len10() As String
        Return TextEncoding.GetString(EncodedData, 45180, 10)
    End Function
    ''' <summary>
    ''' Ends at byte 45695, 18 bytes before DecodeAt45714Len28 starts.
    ''' </summary>
    Friend Shared Function DecodeAt45688Len8() As String
        Return TextEncoding.GetString(EncodedData, 45688, 8)
    End Function
    ''' <summary>
    ''' Starts 44 bytes after DecodeAt19992Len40 ends at 20031, and ends at 20083.
    ''' </summary>
    Friend Shared Function DecodeAt20076Len8() As String
        Return TextEncoding.GetString(EncodedData, 20076, 8)
    End Function
    ''' <summary>
    ''' Ends at byte 99861. It is the last link in the gap-free run that starts with
    ''' DecodeAt99784Len22 at 99784, a run of 78 bytes.
    ''' </summary>
    Friend Shared Function DecodeAt99854Len8() As String
        Return TextEncoding.GetString(EncodedData, 99854, 8)
    End Function
    Friend Shared Function DecodeAt46554Len6() As String
        Return TextEncoding.GetString(EncodedData, 46554, 6)
    End Function
    ''' <summary>
    ''' Ends at byte 99755, 28 bytes before DecodeAt99784Len22 starts.
    ''' </summary>
    Friend Shared Function DecodeAt99742Len14() As String
        Return TextEncoding.GetString(EncodedData, 99742, 14)
    End Function
    Friend Shared Function DecodeAt99474Len12() As String
        Return TextEncoding.GetString(EncodedData, 99474, 12)
    End Function
    Friend Shared Function DecodeAt99386Len10() As String
        Return TextEncoding.GetString(EncodedData, 99386, 10)
    End Function
    ''' <summary>
    ''' DecodeAt99362Len8, DecodeAt99370Len16 and DecodeAt99386Len10 run back to back from 99362 to
    ''' 99395. Lengthening any one of them runs into the next.
    ''' </summary>
    Friend Shared Function DecodeAt99362Len8() As String
        Return TextEncoding.GetString(EncodedData, 99362, 8)
    End Function
    ''' <summary>
    ''' Ends at byte 18855, directly before DecodeAt18856Len50, so neither range can grow toward the
    ''' other without overlapping.
    ''' </summary>
    Friend Shared Function DecodeAt18848Len8() As String
        Return TextEncoding.GetString(EncodedData, 18848, 8)
    End Function
    ''' <summary>
    ''' Starts 24 bytes after DecodeAt98366Len28 ends at 98393, and ends at 98427.
    ''' </summary>
    Friend Shared Function DecodeAt98418Len10() As String
        Return TextEncoding.GetString(EncodedData, 98418, 10)
    End Function
    ''' <summary>
    ''' Ends at byte 98365, directly before DecodeAt98366Len28.
    ''' </summary>
    Friend Shared Function DecodeAt98354Len12() As String
        Return TextEncoding.GetString(EncodedData, 98354, 12)
    End Function
    ''' <summary>
    ''' Ends at byte 98093, 24 bytes before DecodeAt98118Len102 starts.
    ''' </summary>
    Friend Shared Function DecodeAt98082Len12() As String
        Return TextEncoding.GetString(EncodedData, 98082, 12)
    End Function
    ''' <summary>
    ''' With DecodeAt18162Len14 directly before it, bytes 18162 to 18185 are covered without a gap,
    ''' 24 bytes in all.
    ''' </summary>
    Friend Shared Function DecodeAt18176Len10() As String
        Return TextEncoding.GetString(EncodedData, 18176, 10)
    End Function
    ''' <summary>
    ''' Ends at byte 97089. With DecodeAt97070Len12 the two ranges cover 97070 to 97089, 20 bytes.
    ''' </summary>
    Friend Shared Function DecodeAt97082Len8() As String
        Return TextEncoding.GetString(EncodedData, 97082, 8)
    End Function
    ''' <summary>
    ''' Ends at byte 81 past 97000, that is 97081, directly before DecodeAt97082Len8.
    ''' </summary>
    Friend Shared Function DecodeAt97070Len12() As String
        Return TextEncoding.GetString(EncodedData, 97070, 12)
    End Function
    ''' <summary>
    ''' Ends at byte 84519, directly before DecodeAt84520Len38.
    ''' </summary>
    Friend Shared Function DecodeAt84506Len14() As String
        Return TextEncoding.GetString(EncodedData, 84506, 14)
    End Function
    ''' <summary>
    ''' Covers bytes 7212 to 7221, and DecodeAt7222Len14 starts on the next byte.
    ''' </summary>
    Friend Shared Function DecodeAt7212Len10() As String
        Return TextEncoding.GetString(EncodedData, 7212, 10)
    End Function
    Friend Shared Function DecodeAt105716Len16() As String
        Return TextEncoding.GetString(EncodedData, 105716, 16)
    End Function
    ''' <summary>
    ''' Ends at byte 40355, 36 bytes before DecodeAt40392Len30 starts.
    ''' </summary>
    Friend Shared Function DecodeAt40344Len12() As String
        Return TextEncoding.GetString(EncodedData, 40344, 12)
    End Function
    ''' <summary>
    ''' Ends at byte 84367, 38 bytes before DecodeAt84406Len30 starts.
    ''' </summary>
    Friend Shared Function DecodeAt84344Len24() As String
        Return TextEncoding.GetString(EncodedData, 84344, 24)
    End Function
    ''' <summary>
    ''' Reads the first 20 of the 62 bytes of DecodeAt28302Len62.
    ''' </summary>
    Friend Shared Function DecodeAt28302Len20() As String
        Return TextEncoding.GetString(EncodedData, 28302, 20)
    End Function
    ''' <summary>
    ''' Ends at byte 86055, 56 bytes before DecodeAt86112Len16 starts.
    ''' </summary>
    Friend Shared Function DecodeAt86020Len36() As String
        Return TextEncoding.GetString(EncodedData, 86020, 36)
    End Function
    ''' <summary>
    ''' Ends at byte 125869, 72 bytes before DecodeAt125942Len14 starts.
    ''' </summary>
    Friend Shared Function DecodeAt125828Len42() As String
        Return TextEncoding.GetString(EncodedData, 125828, 42)
    End Function
    ''' <summary>
    ''' Ends at byte 84733. DecodeAt84834Len32 starts 100 bytes later.
    ''' </summary>
    Friend Shared Function DecodeAt84722Len12() As String
        Return TextEncoding.GetString(EncodedData, 84722, 12)
    End Function
    ''' <summary>
    ''' Ends at byte 86127, 56 bytes before DecodeAt86184Len14 starts.
    ''' </summary>
    Friend Shared Function DecodeAt86112Len16() As String
        Return TextEncoding.GetString(EncodedData, 86112, 16)
    End Function
    Friend Shared Function DecodeAt86474Len6() As String
        Return TextEncoding.GetString(EncodedData, 86474, 6)
    End Function
    ''' <summary>
    ''' Ends at byte 86367, which closes the 98-byte run that begins with DecodeAt86270Len20 at
    ''' 86270.
    ''' </summary>
    Friend Shared Function DecodeAt86350Len18() As String
        Return TextEncoding.GetString(EncodedData, 86350, 18)
    End Function
    ''' <summary>
    ''' This is the highest range in the class, bytes 127290 to 127307, and it sets the minimum
    ''' array length of 127308.
    ''' </summary>
    Friend Shared Function DecodeAt127290Len18() As String
        ' Worked failure: if EncodedData held 127300 bytes, this call would throw
        ' ArgumentOutOfRangeException, because 127290 plus 18 is 127308, which is more than the
        ' array length. Members whose ranges end lower would still succeed.
        Return TextEncoding.GetString(EncodedData, 127290, 18)
    End Function
    Friend Shared Function DecodeAt86184Len14() As String
        Return TextEncoding.GetString(EncodedData, 86184, 14)
    End Function
    ''' <summary>
    ''' With DecodeAt23722Len20 directly before it, bytes 23722 to 23757 are read as two adjacent
    ''' pieces of 20 and 16 bytes.
    ''' </summary>
    Friend Shared Function DecodeAt23742Len16() As String
        Return TextEncoding.GetString(EncodedData, 23742, 16)
    End Function
    Friend Shared Function DecodeAt125942Len14() As String
        Return TextEncoding.GetString(EncodedData, 125942, 14)
    End Function
    ''' <summary>
    ''' Ends at byte 115727, 26 bytes before DecodeAt115754Len62 starts.
    ''' </summary>
    Friend Shared Function DecodeAt115708Len20() As String
        Return TextEncoding.GetString(EncodedData, 115708, 20)
    End Function
    Friend Shared Function DecodeAt94730Len14() As String
        Return TextEncoding.GetString(EncodedData, 94730, 14)
    End Function
    ''' <summary>
    ''' Ends at byte 98393. With DecodeAt98354Len12 it covers 98354 to 98393, 40 bytes, and
    ''' DecodeAt98418Len10 begins 24 bytes after that.
    ''' </summary>
    Friend Shared Function DecodeAt98366Len28() As String
        Return TextEncoding.GetString(EncodedData, 98366, 28)
    End Function
    ''' <summary>
    ''' Starts 30 bytes after DecodeAt95558Len156 ends at 95713, and runs to 95831.
    ''' </summary>
    Friend Shared Function DecodeAt95744Len88() As String
        Return TextEncoding.GetString(EncodedData, 95744, 88)
    End Function
    ''' <summary>
    ''' Bytes 87864 to 87903 are the last 40 of DecodeAt87854Len50's range.
    ''' </summary>
    Friend Shared Function DecodeAt87864Len40() As String
        ' Starts 10 bytes into DecodeAt87854Len50 and ends with it at 87903. Its text matches the
        ' tail of that result only if byte 87864 starts a character.
        Return TextEncoding.GetString(EncodedData, 87864, 40)
    End Function
    ''' <summary>
    ''' Ends at byte 10495, 30 bytes before DecodeAt10526Len22 starts.
    ''' </summary>
    Friend Shared Function DecodeAt10480Len16() As String
        Return TextEncoding.GetString(EncodedData, 10480, 16)
    End Function
    ''' <summary>
    ''' Ends at byte 103821, exactly 100 bytes before DecodeAt103922Len158 starts.
    ''' </summary>
    Friend Shared Function DecodeAt103794Len28() As String
        Return TextEncoding.GetString(EncodedData, 103794, 28)
    End Function
    Friend Shared Function DecodeAt46688Len26() As String
        Return TextEncoding.GetString(EncodedData, 46688, 26)
    End Function
    ''' <summary>
    ''' Ends at byte 92785, 26 bytes before DecodeAt92812Len82 starts. The 102 bytes from 92684 to
    ''' 92785 belong to this read but not to DecodeAt92524Len160.
    ''' </summary>
    Friend Shared Function DecodeAt92524Len262() As String
        Return TextEncoding.GetString(EncodedData, 92524, 262)
    End Function
    ''' <summary>
    ''' Ends at byte 24295. With DecodeAt24260Len18 before it, these two equal-length reads cover
    ''' 24260 to 24295.
    ''' </summary>
    Friend Shared Function DecodeAt24278Len18() As String
        Return TextEncoding.GetString(EncodedData, 24278, 18)
    End Function
    Friend Shared Function DecodeAt112338Len178() As String
        Return TextEncoding.GetString(EncodedData, 112338, 178)
    End Function
    Friend Shared Function DecodeAt88550Len16() As String
        Return TextEncoding.GetString(EncodedData, 88550, 16)
    End Function
    Friend Shared Function DecodeAt88186Len32() As String
        Return TextEncoding.GetString(EncodedData, 88186, 32)
    End Function
    ''' <summary>
    ''' Ends at byte 87903, so the reads starting at 87904 follow with no gap. Together with
    ''' DecodeAt87904Len34, the run reaches 87937, 84 bytes from 87854.
    ''' </summary>
    Friend Shared Function DecodeAt87854Len50() As String
        Return TextEncoding.GetString(EncodedData, 87854, 50)
    End Function
    Friend Shared Function DecodeAt103256Len46() As String
        Return TextEncoding.GetString(EncodedData, 103256, 46)
    End Function
    ''' <summary>
    ''' Ends at byte 93745, 62 bytes before DecodeAt93808Len60 starts.
    ''' </summary>
    Friend Shared Function DecodeAt93706Len40() As String
        Return TextEncoding.GetString(EncodedData, 93706, 40)
    End Function
    ''' <summary>
    ''' Ends at byte 7235, 10 bytes before DecodeAt7246Len36 starts, so the gap-free run that begins
    ''' at 7212 stops here.
    ''' </summary>
    Friend Shared Function DecodeAt7222Len14() As String
        Return TextEncoding.GetString(EncodedData, 7222, 14)
    End Function
    ''' <summary>
    ''' Lies between DecodeAt117134Len40, which ends at 117173, and DecodeAt117226Len12. That leaves
    ''' 18 bytes before this range and 28 bytes after it that neither neighbour reads.
    ''' </summary>
    Friend Shared Function DecodeAt117192Len6() As String
        Return TextEncoding.GetString(EncodedData, 117192, 6)
    End Function
    ''' <summary>
    ''' Ends at byte 102443. With DecodeAt102396Len28 before it, the span 102396 to 102443 is read
    ''' as 28 plus 20 bytes.
    ''' </summary>
    Friend Shared Function DecodeAt102424Len20() As String
        Return TextEncoding.GetString(EncodedData, 102424, 20)
    End Function
    ''' <summary>
    ''' Ends at byte 96699. The last 10 bytes, 96690 to 96699, lie beyond DecodeAt96676Len14, which
    ''' stops at 96689.
    ''' </summary>
    Friend Shared Function DecodeAt96676Len24() As String
        Return TextEncoding.GetString(EncodedData, 96676, 24)
    End Function
    ''' <summary>
    ''' Ends at byte 8651. With DecodeAt8570Len42 before it, bytes 8570 to 8651 are covered as 42
    ''' plus 40 bytes.
    ''' </summary>
    Friend Shared Function DecodeAt8612Len40() As String
        Return TextEncoding.GetString(EncodedData, 8612, 40)
    End Function
    Friend Shared Function DecodeAt101976Len58() As String
        Return TextEncoding.GetString(EncodedData, 101976, 58)
    End Function
    ''' <summary>
    ''' Ends at byte 101101, 14 bytes before DecodeAt101116Len74 starts.
    ''' </summary>
    Friend Shared Function DecodeAt101082Len20() As String
        Return TextEncoding.GetString(EncodedData, 101082, 20)
    End Function
    Friend Shared Function DecodeAt12594Len14() As String
        Return TextEncoding.GetString(EncodedData, 12594, 14)
    End Function
    Friend Shared Function DecodeAt100436Len42() As String
        Return TextEncoding.GetString(EncodedData, 100436, 42)
    End Function
    Friend Shared Function DecodeAt99806Len48() As String
        Return TextEncoding.GetString(EncodedData, 99806, 48)
    End Function
    ''' <summary>
    ''' Ends at byte 24277, directly before DecodeAt24278Len18.
    ''' </summary>
    Friend Shared Function DecodeAt24260Len18() As String
        Return TextEncoding.GetString(EncodedData, 24260, 18)
    End Function
    ''' <summary>
    ''' The middle piece of the run that starts at 99362, covering bytes 99370 to 99385. Changing
    ''' its count alone would either overlap DecodeAt99386Len10 or open a gap before it.
    ''' </summary>
    Friend Shared Function DecodeAt99370Len16() As String
        Return TextEncoding.GetString(EncodedData, 99370, 16)
    End Function
    Friend Shared Function DecodeAt98920Len16() As String
        Return TextEncoding.GetString(EncodedData, 98920, 16)
    End Function
    Friend Shared Function DecodeAt94328Len52() As String
        Return TextEncoding.GetString(EncodedData, 94328, 52)
    End Function
    ''' <summary>
    ''' Starts 26 bytes after DecodeAt34666Len38 ends at 34703, and ends at 34745.
    ''' </summary>
    Friend Shared Function DecodeAt34730Len16() As String
        Return TextEncoding.GetString(EncodedData, 34730, 16)
    End Function
    ''' <summary>
    ''' Ends at byte 108867. DecodeAt108616Len20 ends at 108635, which leaves 198 bytes between the
    ''' two ranges.
    ''' </summary>
    Friend Shared Function DecodeAt108834Len34() As String
        Return TextEncoding.GetString(EncodedData, 108834, 34)
    End Function
    Friend Shared Function DecodeAt108616Len20() As String
        Return TextEncoding.GetString(EncodedData, 108616, 20)
    End Function
    ''' <summary>
    ''' Reads the first 160 of the 262 bytes of DecodeAt92524Len262, ending at byte 92683.
    ''' </summary>
    Friend Shared Function DecodeAt92524Len160() As String
        Return TextEncoding.GetString(EncodedData, 92524, 160)
    End Function
    Friend Shared Function DecodeAt21340Len30() As String
        Return TextEncoding.GetString(EncodedData, 21340, 30)
    End Function
    Friend Shared Function DecodeAt123314Len34() As String
        Return TextEncoding.GetString(EncodedData, 123314, 34)
    End Function
    ''' <summary>
    ''' Ends at byte 32377, directly before DecodeAt32378Len42.
    ''' </summary>
    Friend Shared Function DecodeAt32356Len22() As String
        Return TextEncoding.GetString(EncodedData, 32356, 22)
    End Function
    ''' <summary>
    ''' Ends at byte 31943, 22 bytes before DecodeAt31966Len18 starts.
    ''' </summary>
    Friend Shared Function DecodeAt31922Len22() As String
        Return TextEncoding.GetString(EncodedData, 31922, 22)
    End Function
    Friend Shared Function DecodeAt31368Len4() As String
        Return TextEncoding.GetString(EncodedData, 31368, 4)
    End Function
    ''' <summary>
    ''' Ends at byte 118933. DecodeAt118842Len36 stops 44 bytes before this range starts, at 118877,
    ''' and DecodeAt118956Len14 starts 22 bytes after it ends.
    ''' </summary>
    Friend Shared Function DecodeAt118922Len12() As String
        Return TextEncoding.GetString(EncodedData, 118922, 12)
    End Function
    Friend Shared Function DecodeAt118150Len34() As String
        Return TextEncoding.GetString(EncodedData, 118150, 34)
    End Function
    Friend Shared Function DecodeAt2578Len16() As String
        Return TextEncoding.GetString(EncodedData, 2578, 16)
    End Function
    ''' <summary>
    ''' Ends at byte 117133, directly before DecodeAt117134Len40.
    ''' </summary>
    Friend Shared Function DecodeAt117120Len14() As String
        Return TextEncoding.GetString(EncodedData, 117120, 14)
    End Function
    Friend Shared Function DecodeAt116874Len42() As String
        Return TextEncoding.GetString(EncodedData, 116874, 42)
    End Function
    ''' <summary>
    ''' Reads the first 14 of the 24 bytes of DecodeAt96676Len24.
    ''' </summary>
    Friend Shared Function DecodeAt96676Len14() As String
        Return TextEncoding.GetString(EncodedData, 96676, 14)
    End Function
    Friend Shared Function DecodeAt30434Len14() As String
        Return TextEncoding.GetString(EncodedData, 30434, 14)
    End Function
    ''' <summary>
    ''' Starts 210 bytes after DecodeAt111150Len110 ends at 111259, and runs to 111543.
    ''' </summary>
    Friend Shared Function DecodeAt111470Len74() As String
        Return TextEncoding.GetString(EncodedData, 111470, 74)
    End Function
    Friend Shared Function DecodeAt113760Len24() As String
        Return TextEncoding.GetString(EncodedData, 113760, 24)
    End Function
    Friend Shared Function DecodeAt120200Len28() As String
        Return TextEncoding.GetString(EncodedData, 120200, 28)
    End Function
    ''' <summary>
    ''' Ends at byte 35925, directly before DecodeAt35926Len38.
    ''' </summary>
    Friend Shared Function DecodeAt35886Len40() As String
        Return TextEncoding.GetString(EncodedData, 35886, 40)
    End Function
    Friend Shared Function DecodeAt123982Len66() As String
        Return TextEncoding.GetString(EncodedData, 123982, 66)
    End Function
    ''' <summary>
    ''' Extends DecodeAt123314Len34's range by 24 bytes, through byte 123371, so the shorter range
    ''' is its prefix.
    ''' </summary>
    Friend Shared Function DecodeAt123314Len58() As String
        Return TextEncoding.GetString(EncodedData, 123314, 58)
    End Function
    Friend Shared Function DecodeAt126590Len18() As String
        Return TextEncoding.GetString(EncodedData, 126590, 18)
    End Function
    ''' <summary>
    ''' Spans bytes 6804 to 7043. DecodeAt6988Len10 sits 184 bytes into it, and DecodeAt7212Len10
    ''' starts 168 bytes after it ends.
    ''' </summary>
    Friend Shared Function DecodeAt6804Len240() As String
        Return TextEncoding.GetString(EncodedData, 6804, 240)
    End Function
    ''' <summary>
    ''' Starts 36 bytes after DecodeAt2938Len24 ends at 2961, and ends at 3005.
    ''' </summary>
    Friend Shared Function DecodeAt2998Len8() As String
        Return TextEncoding.GetString(EncodedData, 2998, 8)
    End Function
    Friend Shared Function DecodeAt13622Len12() As String
        Return TextEncoding.GetString(EncodedData, 13622, 12)
    End Function
    Friend Shared Function DecodeAt2938Len24() As String
        Return TextEncoding.GetString(EncodedData, 2938, 24)
    End Function
    Friend Shared Function DecodeAt45214Len28() As String
        Return TextEncoding.GetString(EncodedData, 45214, 28)
    End Function
    Friend Shared Function DecodeAt44998Len26() As String
        Return TextEncoding.GetString(EncodedData, 44998, 26)
    End Function
    Friend Shared Function DecodeAt44708Len22() As String
        Return TextEncoding.GetString(EncodedData, 44708, 22)
    End Function
    Friend Shared Function DecodeAt44438Len20() As String
        Return TextEncoding.GetString(EncodedData, 44438, 20)
    End Function
    ''' <summary>
    ''' Ends at byte 877. The six bytes 878 to 883 are read by DecodeAt864Len20 but not by this
    ''' member.
    ''' </summary>
    Friend Shared Function DecodeAt864Len14() As String
        Return TextEncoding.GetString(EncodedData, 864, 14)
    End Function
    ''' <summary>
    ''' Ends at byte 1079. With DecodeAt1062Len6 directly before it, bytes 1062 to 1079 are read as
    ''' 6 plus 12 bytes.
    ''' </summary>
    Friend Shared Function DecodeAt1068Len12() As String
        Return TextEncoding.GetString(EncodedData, 1068, 12)
    End Function
    ''' <summary>
    ''' Bytes 864 to 883 contain all of DecodeAt864Len14's bytes. DecodeAt884Len6 starts on the very
    ''' next byte, so lengthening this range would overlap it.
    ''' </summary>
    Friend Shared Function DecodeAt864Len20() As String
        Return TextEncoding.GetString(EncodedData, 864, 20)
    End Function
    Friend Shared Function DecodeAt43572Len20() As String
        Return TextEncoding.GetString(EncodedData, 43572, 20)
    End Function
    ''' <summary>
    ''' Covers bytes 322 to 363. DecodeAt394Len4 starts 30 bytes after this range ends.
    ''' </summary>
    Friend Shared Function DecodeAt322Len42() As String
        Return TextEncoding.GetString(EncodedData, 322, 42)
    End Function
    Friend Shared Function DecodeAt4290Len14() As String
        Return TextEncoding.GetString(EncodedData, 4290, 14)
    End Function
    ''' <summary>
    ''' Ends at byte 11337, 50 bytes before DecodeAt11388Len4 starts.
    ''' </summary>
    Friend Shared Function DecodeAt11316Len22() As String
        Return TextEncoding.GetString(EncodedData, 11316, 22)
    End Function
    ''' <summary>
    ''' Covers bytes 394 to 397, and DecodeAt398Len14 starts on the next byte.
    ''' </summary>
    Friend Shared Function DecodeAt394Len4() As String
        Return TextEncoding.GetString(EncodedData, 394, 4)
    End Function
    ''' <summary>
    ''' Starts 58 bytes after DecodeAt28784Len40 ends at 28823, and ends at 28903.
    ''' </summary>
    Friend Shared Function DecodeAt28882Len22() As String
        Return TextEncoding.GetString(EncodedData, 28882, 22)
    End Function
    ''' <summary>
    ''' Ends at byte 1811. The first four bytes, 1798 to 1801, and the last two, 1810 and 1811, are
    ''' the parts not shared with DecodeAt1802Len8.
    ''' </summary>
    Friend Shared Function DecodeAt1798Len14() As String
        Return TextEncoding.GetString(EncodedData, 1798, 14)
    End Function
    Friend Shared Function DecodeAt1482Len18() As String
        Return TextEncoding.GetString(EncodedData, 1482, 18)
    End Function
    ''' <summary>
    ''' Bytes 1802 to 1809 lie inside DecodeAt1798Len14's range, 1798 to 1811.
    ''' </summary>
    Friend Shared Function DecodeAt1802Len8() As String
        Return TextEncoding.GetString(EncodedData, 1802, 8)
    End Function
    Friend Shared Function DecodeAt1142Len4() As String
        Return TextEncoding.GetString(EncodedData, 1142, 4)
    End Function
    ''' <summary>
    ''' Covers bytes 1062 to 1067, and DecodeAt1068Len12 starts on the next byte.
    ''' </summary>
    Friend Shared Function DecodeAt1062Len6() As String
        Return TextEncoding.GetString(EncodedData, 1062, 6)
    End Function
    ''' <summary>
    ''' Ends at byte 889, and DecodeAt890Len32 starts on the next byte. Bytes 864 to 921 are
    ''' therefore read by three back-to-back ranges: DecodeAt864Len20, this one and
    ''' DecodeAt890Len32.
    ''' </summary>
    Friend Shared Function DecodeAt884Len6() As String
        Return TextEncoding.GetString(EncodedData, 884, 6)
    End Function
    ''' <summary>
    ''' Bytes 628 to 635 are the last 8 of DecodeAt626Len10's range, so the two share their end.
    ''' </summary>
    Friend Shared Function DecodeAt628Len8() As String
        Return TextEncoding.GetString(EncodedData, 628, 8)
    End Function
    Friend Shared Function DecodeAt51842Len6() As String
        Return TextEncoding.GetString(EncodedData, 51842, 6)
    End Function
    ''' <summary>
    ''' Bytes 626 and 627, the first two of this range, are the only ones that DecodeAt628Len8 does
    ''' not read.
    ''' </summary>
    Friend Shared Function DecodeAt626Len10() As String
        Return TextEncoding.GetString(EncodedData, 626, 10)
    End Function
    ''' <summary>
    ''' Reads bytes 428 and 429, 16 bytes after DecodeAt398Len14 ends at 411.
    ''' </summary>
    Friend Shared Function DecodeAt428Len2() As String
        Return TextEncoding.GetString(EncodedData, 428, 2)
    End Function
    ''' <summary>
    ''' Bytes 16198 to 16215 lie inside DecodeAt16002Len332's range, 16002 to 16333.
    ''' </summary>
    Friend Shared Function DecodeAt16198Len18() As String
        ' Starts 196 bytes into DecodeAt16002Len332 and ends at 16215.
        Return TextEncoding.GetString(EncodedData, 16198, 18)
    End Function
    ''' <summary>
    ''' Starts 42 bytes after DecodeAt16002Len332 ends at 16333, and ends at 16397.
    ''' </summary>
    Friend Shared Function DecodeAt16376Len22() As String
        Return TextEncoding.GetString(EncodedData, 16376, 22)
    End Function
    Friend Shared Function DecodeAt15672Len28() As String
        Return TextEncoding.GetString(EncodedData, 15672, 28)
    End Function
    ''' <summary>
    ''' Ends at byte 15113, 16 bytes before DecodeAt15130Len14 starts.
    ''' </summary>
    Friend Shared Function DecodeAt15088Len26() As String
        Return TextEncoding.GetString(EncodedData, 15088, 26)
    End Function
    Friend Shared Function DecodeAt29314Len20() As String
        Return TextEncoding.GetString(EncodedData, 29314, 20)
    End Function
    Friend Shared Function DecodeAt14698Len16() As String
        Return TextEncoding.GetString(EncodedData, 14698, 16)
    End Function
    Friend Shared Function DecodeAt62660Len16() As String
        Return TextEncoding.GetString(EncodedData, 62660, 16)
    End Function
    Friend Shared Function DecodeAt14290Len20() As String
        Return TextEncoding.GetString(EncodedData, 14290, 20)
    End Function
    ''' <summary>
    ''' Ends at byte 14055, 44 bytes before DecodeAt14100Len18 starts.
    ''' </summary>
    Friend Shared Function DecodeAt14010Len46() As String
        Return TextEncoding.GetString(EncodedData, 14010, 46)
    End Function
    Friend Shared Function DecodeAt13318Len22() As String
        Return TextEncoding.GetString(EncodedData, 13318, 22)
    End Function
    Friend Shared Function DecodeAt12986Len32() As String
        Return TextEncoding.GetString(EncodedData, 12986, 32)
    End Function
    Friend Shared Function DecodeAt12402Len32() As String
        Return TextEncoding.GetString(EncodedData, 12402, 32)
    End Function
    Friend Shared Function DecodeAt12090Len32() As String
        Return TextEncoding.GetString(EncodedData, 12090, 32)
    End Function
    Friend Shared Function DecodeAt11714Len16() As String
        Return TextEncoding.GetString(EncodedData, 11714, 16)
    End Function
    ''' <summary>
    ''' Covers bytes 11438 to 11463, and DecodeAt11464Len16 starts on the next byte.
    ''' </summary>
    Friend Shared Function DecodeAt11438Len26() As String
        Return TextEncoding.GetString(EncodedData, 11438, 26)
    End Function
    Friend Shared Function DecodeAt10526Len22() As String
        Return TextEncoding.GetString(EncodedData, 10526, 22)
    End Function
    Friend Shared Function DecodeAt10312Len34() As String
        Return TextEncoding.GetString(EncodedData, 10312, 34)
    End Function
    Friend Shared Function DecodeAt9644Len24() As String
        Return TextEncoding.GetString(EncodedData, 9644, 24)
    End Function
    Friend Shared Function DecodeAt9292Len28() As String
        Return TextEncoding.GetString(EncodedData, 9292, 28)
    End Function
    Friend Shared Function DecodeAt8838Len10() As String
        Return TextEncoding.GetString(EncodedData, 8838, 10)
    End Function
    ''' <summary>
    ''' Ends at byte 8611, directly before DecodeAt8612Len40.
    ''' </summary>
    Friend Shared Function DecodeAt8570Len42() As String
        Return TextEncoding.GetString(EncodedData, 8570, 42)
    End Function
    Friend Shared Function DecodeAt8126Len38() As String
        Return TextEncoding.GetString(EncodedData, 8126, 38)
    End Function
    Friend Shared Function DecodeAt7246Len36() As String
        Return TextEncoding.GetString(EncodedData, 7246, 36)
    End Function
    Friend Shared Function DecodeAt6224Len16() As String
        Return TextEncoding.GetString(EncodedData, 6224, 16)
    End Function
    Friend Shared Function DecodeAt5886Len34() As String
        Return TextEncoding.GetString(EncodedData, 5886, 34)
    End Function
    Friend Shared Function DecodeAt5286Len34() As String
        Return TextEncoding.GetString(EncodedData, 5286, 34)
    End Function
    Friend Shared Function DecodeAt4628Len30() As String
        Return TextEncoding.GetString(EncodedData, 4628, 30)
    End Function
    ''' <summary>
    ''' Starts 48 bytes after DecodeAt3962Len12 ends at 3973, and ends at 4031.
    ''' </summary>
    Friend Shared Function DecodeAt4022Len10() As String
        Return TextEncoding.GetString(EncodedData, 4022, 10)
    End Function
    Friend Shared Function DecodeAt3962Len12() As String
        Return TextEncoding.GetString(EncodedData, 3962, 12)
    End Function
    Friend Shared Function DecodeAt3820Len10() As String
        Return TextEncoding.GetString(EncodedData, 3820, 10)
    End Function
    ''' <summary>
    ''' Contains DecodeAt3664Len8's bytes as its first 8.
    ''' </summary>
    Friend Shared Function DecodeAt3664Len30() As String
        Return TextEncoding.GetString(EncodedData, 3664, 30)
    End Function
    Friend Shared Function DecodeAt51010Len46() As String
        Return TextEncoding.GetString(EncodedData, 51010, 46)
    End Function
    Friend Shared Function DecodeAt50386Len32() As String
        Return TextEncoding.GetString(EncodedData, 50386, 32)
    End Function
    Friend Shared Function DecodeAt2408Len34() As String
        Return TextEncoding.GetString(EncodedData, 2408, 34)
    End Function
    Friend Shared Function DecodeAt48948Len32() As String
        Return TextEncoding.GetString(EncodedData, 48948, 32)
    End Function
    Friend Shared Function DecodeAt1554Len42() As String
        Return TextEncoding.GetString(EncodedData, 1554, 42)
    End Function
    Friend Shared Function DecodeAt890Len32() As String
        Return TextEncoding.GetString(EncodedData, 890, 32)
    End Function
    Friend Shared Function DecodeAt548Len32() As String
        Return TextEncoding.GetString(EncodedData, 548, 32)
    End Function
    ''' <summary>
    ''' Starts at byte 74, the lowest offset among these members, so bytes 0 to 73 of EncodedData
    ''' are read by none of them.
    ''' </summary>
    Friend Shared Function DecodeAt74Len32() As String
        Return TextEncoding.GetString(EncodedData, 74, 32)
    End Function
    Friend Shared Function DecodeAt17444Len50() As String
        Return TextEncoding.GetString(EncodedData, 17444, 50)
    End Function
    Friend Shared Function DecodeAt124972Len26() As String
        Return TextEncoding.GetString(EncodedData, 124972, 26)
    End Function
    Friend Shared Function DecodeAt121936Len20() As String
        Return TextEncoding.GetString(EncodedData, 121936, 20)
    End Function
    Friend Shared Function DecodeAt123476Len20() As String
        Return TextEncoding.GetString(EncodedData, 123476, 20)
    End Function
    ''' <summary>
    ''' Ends at byte 122827. DecodeAt122776Len4 ends at 122779, which leaves 44 bytes between these
    ''' two four-byte reads.
    ''' </summary>
    Friend Shared Function DecodeAt122824Len4() As String
        Return TextEncoding.GetString(EncodedData, 122824, 4)
    End Function
    Friend Shared Function DecodeAt122776Len4() As String
        Return TextEncoding.GetString(EncodedData, 122776, 4)
    End Function
    Friend Shared Function DecodeAt11388Len4() As String
        Return TextEncoding.GetString(EncodedData, 11388, 4)
    End Function
    Friend Shared Function DecodeAt94128Len6() As String
        Return TextEncoding.GetString(EncodedData, 94128, 6)
    End Function
    ''' <summary>
    ''' Starts 20 bytes after DecodeAt29406Len4 ends at 29409, and ends at 29433.
    ''' </summary>
    Friend Shared Function DecodeAt29430Len4() As String
        Return TextEncoding.GetString(EncodedData, 29430, 4)
    End Function
    Friend Shared Function DecodeAt44354Len6() As String
        Return TextEncoding.GetString(EncodedData, 44354, 6)
    End Function
    Friend Shared Function DecodeAt122546Len4() As String
        Return TextEncoding.GetString(EncodedData, 122546, 4)
    End Function
    Friend Shared Function DecodeAt29406Len4() As String
        Return TextEncoding.GetString(EncodedData, 29406, 4)
    End Function
    Friend Shared Function DecodeAt44140Len6() As String
        Return TextEncoding.GetString(EncodedData, 44140, 6)
    End Function
    Friend Shared Function DecodeAt122418Len12() As String
        Return TextEncoding.GetString(EncodedData, 122418, 12)
    End Function
    ''' <summary>
    ''' Starts 32 bytes after DecodeAt43684Len42 ends at 43725, and ends at 43775.
    ''' </summary>
    Friend Shared Function DecodeAt43758Len18() As String
        Return TextEncoding.GetString(EncodedData, 43758, 18)
    End Function
    Friend Shared Function DecodeAt45980Len10() As String
        Return TextEncoding.GetString(EncodedData, 45980, 10)
    End Function
    Friend Shared Function DecodeAt124182Len16() As String
        Return TextEncoding.GetString(EncodedData, 124182, 16)
    End Function
    Friend Shared Function DecodeAt123832Len30() As String
        Return TextEncoding.GetString(EncodedData, 123832, 30)
    End Function
    Friend Shared Function DecodeAt42372Len96() As String
        Return TextEncoding.GetString(EncodedData, 42372, 96)
    End Function
    ''' <summary>
    ''' Ends at byte 117337. With DecodeAt117226Len12 before it, bytes 117226 to 117337 are read as
    ''' 12 plus 100 bytes.
    ''' </summary>
    Friend Shared Function DecodeAt117238Len100() As String
        Return TextEncoding.GetString(EncodedData, 117238, 100)
    End Function
    Friend Shared Function DecodeAt54000Len80() As String
        Return TextEncoding.GetString(EncodedData, 54000, 80)
    End Function
    ''' <summary>
    ''' Ends at byte 9291, directly before DecodeAt9292Len28.
    ''' </summary>
    Friend Shared Function DecodeAt9166Len126() As String
        Return TextEncoding.GetString(EncodedData, 9166, 126)
    End Function
    Friend Shared Function DecodeAt31966Len18() As String
        Return TextEncoding.GetString(EncodedData, 31966, 18)
    End Function
    ''' <summary>
    ''' Starts 18 bytes after DecodeAt27020Len58 ends at 27077, and ends at 27111.
    ''' </summary>
    Friend Shared Function DecodeAt27096Len16() As String
        Return TextEncoding.GetString(EncodedData, 27096, 16)
    End Function
    ''' <summary>
    ''' Bytes 6988 to 6997 lie inside DecodeAt6804Len240's range, 6804 to 7043.
    ''' </summary>
    Friend Shared Function DecodeAt6988Len10() As String
        Return TextEncoding.GetString(EncodedData, 6988, 10)
    End Function
    Friend Shared Function DecodeAt12532Len14() As String
        Return TextEncoding.GetString(EncodedData, 12532, 14)
    End Function
    Friend Shared Function DecodeAt2064Len20() As String
        Return TextEncoding.GetString(EncodedData, 2064, 20)
    End Function
    Friend Shared Function DecodeAt82504Len52() As String
        Return TextEncoding.GetString(EncodedData, 82504, 52)
    End Function
    Friend Shared Function DecodeAt4482Len6() As String
        Return TextEncoding.GetString(EncodedData, 4482, 6)
    End Function
    ''' <summary>
    ''' Starts 24 bytes after DecodeAt27944Len18 ends at 27961, and ends at 27989.
    ''' </summary>
    Friend Shared Function DecodeAt27986Len4() As String
        Return TextEncoding.GetString(EncodedData, 27986, 4)
    End Function
    ''' <summary>
    ''' This is the longest range in the class, bytes 16002 to 16333, and it contains
    ''' DecodeAt16198Len18.
    ''' </summary>
    Friend Shared Function DecodeAt16002Len332() As String
        ' This result contains DecodeAt16198Len18's text only when bytes 16198 and 16216 are both
        ' character boundaries. Otherwise the characters at those edges differ between the two
        ' results.
        Return TextEncoding.GetString(EncodedData, 16002, 332)
    End Function
    Friend Shared Function DecodeAt15130Len14() As String
        Return TextEncoding.GetString(EncodedData, 15130, 14)
    End Function
    Friend Shared Function DecodeAt41508Len12() As String
        Return TextEncoding.GetString(EncodedData, 41508, 12)
    End Function
    ''' <summary>
    ''' Ends at byte 35963. With DecodeAt35886Len40 the two ranges form a run from 35886 to 35963,
    ''' 78 bytes.
    ''' </summary>
    Friend Shared Function DecodeAt35926Len38() As String
        Return TextEncoding.GetString(EncodedData, 35926, 38)
    End Function
    Friend Shared Function DecodeAt35402Len30() As String
        Return TextEncoding.GetString(EncodedData, 35402, 30)
    End Function
    Friend Shared Function DecodeAt34666Len38() As String
        Return TextEncoding.GetString(EncodedData, 34666, 38)
    End Function
    Friend Shared Function DecodeAt85034Len30() As String
        Return TextEncoding.GetString(EncodedData, 85034, 30)
    End Function
    ''' <summary>
    ''' Ends at byte 84557. With DecodeAt84506Len14 the two ranges cover 84506 to 84557, 52 bytes.
    ''' </summary>
    Friend Shared Function DecodeAt84520Len38() As String
        Return TextEncoding.GetString(EncodedData, 84520, 38)
    End Function
    ''' <summary>
    ''' Ends at byte 32495. Its first 18 bytes, 32466 to 32483, lie outside DecodeAt32484Len12.
    ''' </summary>
    Friend Shared Function DecodeAt32466Len30() As String
        Return TextEncoding.GetString(EncodedData, 32466, 30)
    End Function
    Friend Shared Function DecodeAt31578Len38() As String
        Return TextEncoding.GetString(EncodedData, 31578, 38)
    End Function
    Friend Shared Function DecodeAt91936Len52() As String
        Return TextEncoding.GetString(EncodedData, 91936, 52)
    End Function
    Friend Shared Function DecodeAt40392Len30() As String
        Return TextEncoding.GetString(EncodedData, 40392, 30)
    End Function
    Friend Shared Function DecodeAt39820Len28() As String
        Return TextEncoding.GetString(EncodedData, 39820, 28)
    End Function
    Friend Shared Function DecodeAt89834Len24() As String
        Return TextEncoding.GetString(EncodedData, 89834, 24)
    End Function
    Friend Shared Function DecodeAt16550Len34() As String
        Return TextEncoding.GetString(EncodedData, 16550, 34)
    End Function
    Friend Shared Function DecodeAt17756Len14() As String
        Return TextEncoding.GetString(EncodedData, 17756, 14)
    End Function
    Friend Shared Function DecodeAt21830Len34() As String
        Return TextEncoding.GetString(EncodedData, 21830, 34)
    End Function
    Friend Shared Function DecodeAt18652Len36() As String
        Return TextEncoding.GetString(EncodedData, 18652, 36)
    End Function
    ''' <summary>
    ''' Ends at byte 18175, directly before DecodeAt18176Len10.
    ''' </summary>
    Friend Shared Function DecodeAt18162Len14() As String
        Return TextEncoding.GetString(EncodedData, 18162, 14)
    End Function
    Friend Shared Function DecodeAt20624Len48() As String
        Return TextEncoding.GetString(EncodedData, 20624, 48)
    End Function
    ''' <summary>
    ''' Ends at byte 27347, directly before DecodeAt27348Len20.
    ''' </summary>
    Friend Shared Function DecodeAt27320Len28() As String
        Return TextEncoding.GetString(EncodedData, 27320, 28)
    End Function
    Friend Shared Function DecodeAt19992Len40() As String
        Return TextEncoding.GetString(EncodedData, 19992, 40)
    End Function
    ''' <summary>
    ''' Ends at byte 63101, directly before DecodeAt63102Len22.
    ''' </summary>
    Friend Shared Function DecodeAt63054Len48() As String
        Return TextEncoding.GetString(EncodedData, 63054, 48)
    End Function
    Friend Shared Function DecodeAt45714Len28() As String
        Return TextEncoding.GetString(EncodedData, 45714, 28)
    End Function
    Friend Shared Function DecodeAt45360Len150() As String
        Return TextEncoding.GetString(EncodedData, 45360, 150)
    End Function
    Friend Shared Function DecodeAt109512Len28() As String
        Return TextEncoding.GetString(EncodedData, 109512, 28)
    End Function
    Friend Shared Function DecodeAt43684Len42() As String
        Return TextEncoding.GetString(EncodedData, 43684, 42)
    End Function
    Friend Shared Function DecodeAt43076Len24() As String
        Return TextEncoding.GetString(EncodedData, 43076, 24)
    End Function
    Friend Shared Function DecodeAt42672Len38() As String
        Return TextEncoding.GetString(EncodedData, 42672, 38)
    End Function
    Friend Shared Function DecodeAt41818Len84() As String
        Return TextEncoding.GetString(EncodedData, 41818, 84)
    End Function
    Friend Shared Function DecodeAt40466Len48() As String
        Return TextEncoding.GetString(EncodedData, 40466, 48)
    End Function
    Friend Shared Function DecodeAt39466Len78() As String
        Return TextEncoding.GetString(EncodedData, 39466, 78)
    End Function
    ''' <summary>
    ''' Ends at byte 38531, directly before DecodeAt38532Len24.
    ''' </summary>
    Friend Shared Function DecodeAt38490Len42() As String
        Return TextEncoding.GetString(EncodedData, 38490, 42)
    End Function
    ''' <summary>
    ''' Ends at byte 37789, 34 bytes before the two reads that start at 37824.
    ''' </summary>
    Friend Shared Function DecodeAt37766Len24() As String
        Return TextEncoding.GetString(EncodedData, 37766, 24)
    End Function
    Friend Shared Function DecodeAt37532Len22() As String
        Return TextEncoding.GetString(EncodedData, 37532, 22)
    End Function
    Friend Shared Function DecodeAt36804Len32() As String
        Return TextEncoding.GetString(EncodedData, 36804, 32)
    End Function
    Friend Shared Function DecodeAt36184Len14() As String
        Return TextEncoding.GetString(EncodedData, 36184, 14)
    End Function
    ''' <summary>
    ''' Starts 8 bytes after DecodeAt36026Len20 ends at 36045, so that range could grow by at most 8
    ''' bytes before the two share data.
    ''' </summary>
    Friend Shared Function DecodeAt36054Len10() As String
        Return TextEncoding.GetString(EncodedData, 36054, 10)
    End Function
    Friend Shared Function DecodeAt36026Len20() As String
        Return TextEncoding.GetString(EncodedData, 36026, 20)
    End Function
    Friend Shared Function DecodeAt35740Len16() As String
        Return TextEncoding.GetString(EncodedData, 35740, 16)
    End Function
    Friend Shared Function DecodeAt35538Len44() As String
        Return TextEncoding.GetString(EncodedData, 35538, 44)
    End Function
    Friend Shared Function DecodeAt35032Len50() As String
        Return TextEncoding.GetString(EncodedData, 35032, 50)
    End Function
    Friend Shared Function DecodeAt33908Len52() As String
        Return TextEncoding.GetString(EncodedData, 33908, 52)
    End Function
    Friend Shared Function DecodeAt32938Len42() As String
        Return TextEncoding.GetString(EncodedData, 32938, 42)
    End Function
    ''' <summary>
    ''' Ends at byte 32419. DecodeAt32466Len30 starts 46 bytes later.
    ''' </summary>
    Friend Shared Function DecodeAt32378Len42() As String
        Return TextEncoding.GetString(EncodedData, 32378, 42)
    End Function
    Friend Shared Function DecodeAt75078Len46() As String
        Return TextEncoding.GetString(EncodedData, 75078, 46)
    End Function
    ''' <summary>
    ''' Ends at byte 30675, directly before DecodeAt30676Len22.
    ''' </summary>
    Friend Shared Function DecodeAt30656Len20() As String
        Return TextEncoding.GetString(EncodedData, 30656, 20)
    End Function
    Friend Shared Function DecodeAt30278Len28() As String
        Return TextEncoding.GetString(EncodedData, 30278, 28)
    End Function
    Friend Shared Function DecodeAt29958Len30() As String
        Return TextEncoding.GetString(EncodedData, 29958, 30)
    End Function
    Friend Shared Function DecodeAt72820Len46() As String
        Return TextEncoding.GetString(EncodedData, 72820, 46)
    End Function
    Friend Shared Function DecodeAt28784Len40() As String
        Return TextEncoding.GetString(EncodedData, 28784, 40)
    End Function
    ''' <summary>
    ''' Ends at byte 28253, 48 bytes before the two reads that start at 28302.
    ''' </summary>
    Friend Shared Function DecodeAt28222Len32() As String
        Return TextEncoding.GetString(EncodedData, 28222, 32)
    End Function
    Friend Shared Function DecodeAt27840Len26() As String
        Return TextEncoding.GetString(EncodedData, 27840, 26)
    End Function
    Friend Shared Function DecodeAt27020Len58() As String
        Return TextEncoding.GetString(EncodedData, 27020, 58)
    End Function
    Friend Shared Function DecodeAt25972Len46() As String
        Return TextEncoding.GetString(EncodedData, 25972, 46)
    End Function
    Friend Shared Function DecodeAt68582Len56() As String
        Return TextEncoding.GetString(EncodedData, 68582, 56)
    End Function
    Friend Shared Function DecodeAt67802Len78() As String
        Return TextEncoding.GetString(EncodedData, 67802, 78)
    End Function
    Friend Shared Function DecodeAt22942Len32() As String
        Return TextEncoding.GetString(EncodedData, 22942, 32)
    End Function
    Friend Shared Function DecodeAt22320Len34() As String
        Return TextEncoding.GetString(EncodedData, 22320, 34)
    End Function
    ''' <summary>
    ''' Extends DecodeAt21830Len34 by 12 bytes, through byte 21875.
    ''' </summary>
    Friend Shared Function DecodeAt21830Len46() As String
        ' Reads through byte 21875. Under a two-byte encoding such as UTF-16 that is 23 units,
        ' against 17 units for DecodeAt21830Len34.
        Return TextEncoding.GetString(EncodedData, 21830, 46)
    End Function
    Friend Shared Function DecodeAt64848Len42() As String
        Return TextEncoding.GetString(EncodedData, 64848, 42)
    End Function
    ''' <summary>
    ''' Covers 304 bytes, 113350 to 113653, second in size only to DecodeAt16002Len332 among these
    ''' ranges. DecodeAt113760Len24 starts 106 bytes after it ends.
    ''' </summary>
    Friend Shared Function DecodeAt113350Len304() As String
        Return TextEncoding.GetString(EncodedData, 113350, 304)
    End Function
    Friend Shared Function DecodeAt64302Len50() As String
        Return TextEncoding.GetString(EncodedData, 64302, 50)
    End Function
    ''' <summary>
    ''' Spans 170 bytes, 63762 to 63931. DecodeAt63700Len22 ends 40 bytes before it starts, and
    ''' DecodeAt63992Len20 starts 60 bytes after it ends.
    ''' </summary>
    Friend Shared Function DecodeAt63762Len170() As String
        Return TextEncoding.GetString(EncodedData, 63762, 170)
    End Function
    Friend Shared Function DecodeAt60832Len52() As String
        Return TextEncoding.GetString(EncodedData, 60832, 52)
    End Function
    Friend Shared Function DecodeAt103922Len158() As String
        Return TextEncoding.GetString(EncodedData, 103922, 158)
    End Function
    Friend Shared Function DecodeAt58040Len42() As String
        Return TextEncoding.GetString(EncodedData, 58040, 42)
    End Function
    Friend Shared Function DecodeAt56950Len220() As String
        Return TextEncoding.GetString(EncodedData, 56950, 220)
    End Function
    Friend Shared Function DecodeAt96538Len48() As String
        Return TextEncoding.GetString(EncodedData, 96538, 48)
    End Function
    Friend Shared Function DecodeAt95558Len156() As String
        Return TextEncoding.GetString(EncodedData, 95558, 156)
    End Function
    Friend Shared Function DecodeAt79518Len16() As String
        Return TextEncoding.GetString(EncodedData, 79518, 16)
    End Function
    Friend Shared Function DecodeAt50138Len42() As String
        Return TextEncoding.GetString(EncodedData, 50138, 42)
    End Function
    ''' <summary>
    ''' Ends at byte 78527. From 78338 to here, DecodeAt78338Len18, DecodeAt78356Len124 and this
    ''' read cover 190 bytes with no gap.
    ''' </summary>
    Friend Shared Function DecodeAt78480Len48() As String
        Return TextEncoding.GetString(EncodedData, 78480, 48)
    End Function
    Friend Shared Function DecodeAt71690Len44() As String
        Return TextEncoding.GetString(EncodedData, 71690, 44)
    End Function
    ''' <summary>
    ''' Contains DecodeAt68928Len16's bytes as its first 16.
    ''' </summary>
    Friend Shared Function DecodeAt68928Len28() As String
        Return TextEncoding.GetString(EncodedData, 68928, 28)
    End Function
    ''' <summary>
    ''' Contains DecodeAt69368Len10's bytes as its first 10.
    ''' </summary>
    Friend Shared Function DecodeAt69368Len22() As String
        Return TextEncoding.GetString(EncodedData, 69368, 22)
    End Function
    Friend Shared Function DecodeAt69938Len32() As String
        Return TextEncoding.GetString(EncodedData, 69938, 32)
    End Function
    Friend Shared Function DecodeAt84410Len26() As String
        Return TextEncoding.GetString(EncodedData, 84410, 26)
    End Function
    Friend Shared Function DecodeAt78796Len22() As String
        Return TextEncoding.GetString(EncodedData, 78796, 22)
    End Function
    Friend Shared Function DecodeAt118956Len14() As String
        Return TextEncoding.GetString(EncodedData, 118956, 14)
    End Function
    Friend Shared Function DecodeAt28578Len32() As String
        Return TextEncoding.GetString(EncodedData, 28578, 32)
    End Function
    Friend Shared Function DecodeAt73286Len56() As String
        Return TextEncoding.GetString(EncodedData, 73286, 56)
    End Function
    Friend Shared Function DecodeAt72396Len30() As String
        Return TextEncoding.GetString(EncodedData, 72396, 30)
    End Function
    Friend Shared Function DecodeAt11916Len16() As String
        Return TextEncoding.GetString(EncodedData, 11916, 16)
    End Function
    ''' <summary>
    ''' Reads the first 24 of the 26 bytes of DecodeAt27840Len26.
    ''' </summary>
    Friend Shared Function DecodeAt27840Len24() As String
        Return TextEncoding.GetString(EncodedData, 27840, 24)
    End Function
    ''' <summary>
    ''' Ends at byte 11479. With DecodeAt11438Len26 the two ranges cover 11438 to 11479, 42 bytes.
    ''' </summary>
    Friend Shared Function DecodeAt11464Len16() As String
        Return TextEncoding.GetString(EncodedData, 11464, 16)
    End Function
    Friend Shared Function DecodeAt71084Len36() As String
        Return TextEncoding.GetString(EncodedData, 71084, 36)
    End Function
    Friend Shared Function DecodeAt77246Len56() As String
        Return TextEncoding.GetString(EncodedData, 77246, 56)
    End Function
    Friend Shared Function DecodeAt76398Len52() As String
        Return TextEncoding.GetString(EncodedData, 76398, 52)
    End Function
    Friend Shared Function DecodeAt49172Len44() As String
        Return TextEncoding.GetString(EncodedData, 49172, 44)
    End Function
    Friend Shared Function DecodeAt119828Len60() As String
        Return TextEncoding.GetString(EncodedData, 119828, 60)
    End Function
    Friend Shared Function DecodeAt81102Len50() As String
        Return TextEncoding.GetString(EncodedData, 81102, 50)
    End Function
    Friend Shared Function DecodeAt77624Len28() As String
        Return TextEncoding.GetString(EncodedData, 77624, 28)
    End Function
    Friend Shared Function DecodeAt85354Len30() As String
        Return TextEncoding.GetString(EncodedData, 85354, 30)
    End Function
    Friend Shared Function DecodeAt84834Len32() As String
        Return TextEncoding.GetString(EncodedData, 84834, 32)
    End Function
    ''' <summary>
    ''' Ends at byte 39223, directly before DecodeAt39224Len26.
    ''' </summary>
    Friend Shared Function DecodeAt39204Len20() As String
        Return TextEncoding.GetString(EncodedData, 39204, 20)
    End Function
    ''' <summary>
    ''' Bytes 8918 to 8935 are the last 18 of DecodeAt8916Len20's range.
    ''' </summary>
    Friend Shared Function DecodeAt8918Len18() As String
        Return TextEncoding.GetString(EncodedData, 8918, 18)
    End Function
    ''' <summary>
    ''' Covers bytes 84406 to 84435, and DecodeAt84410Len26 reads the last 26 of them.
    ''' </summary>
    Friend Shared Function DecodeAt84406Len30() As String
        ' DecodeAt84410Len26 skips the first four bytes, 84406 to 84409, which is two units under
        ' a two-byte encoding such as UTF-16.
        Return TextEncoding.GetString(EncodedData, 84406, 30)
    End Function
    Friend Shared Function DecodeAt84180Len20() As String
        Return TextEncoding.GetString(EncodedData, 84180, 20)
    End Function
    Friend Shared Function DecodeAt83904Len132() As String
        Return TextEncoding.GetString(EncodedData, 83904, 132)
    End Function
    Friend Shared Function DecodeAt81688Len38() As String
        Return TextEncoding.GetString(EncodedData, 81688, 38)
    End Function
    Friend Shared Function DecodeAt79742Len42() As String
        Return TextEncoding.GetString(EncodedData, 79742, 42)
    End Function
    Friend Shared Function DecodeAt106274Len30() As String
        Return TextEncoding.GetString(EncodedData, 106274, 30)
    End Function
    Friend Shared Function DecodeAt85880Len36() As String
        Return TextEncoding.GetString(EncodedData, 85880, 36)
    End Function
    Friend Shared Function DecodeAt86290Len60() As String
        Return TextEncoding.GetString(EncodedData, 86290, 60)
    End Function
    Friend Shared Function DecodeAt87190Len48() As String
        Return TextEncoding.GetString(EncodedData, 87190, 48)
    End Function
    Friend Shared Function DecodeAt87904Len28() As String
        Return TextEncoding.GetString(EncodedData, 87904, 28)
    End Function
    ''' <summary>
    ''' Extends DecodeAt87904Len28 by six bytes. DecodeAt87854Len50 ends at byte 87903, directly
    ''' before both ranges.
    ''' </summary>
    Friend Shared Function DecodeAt87904Len34() As String
        Return TextEncoding.GetString(EncodedData, 87904, 34)
    End Function
    Friend Shared Function DecodeAt88978Len48() As String
        Return TextEncoding.GetString(EncodedData, 88978, 48)
    End Function
    Friend Shared Function DecodeAt98118Len102() As String
        Return TextEncoding.GetString(EncodedData, 98118, 102)
    End Function
    Friend Shared Function DecodeAt96294Len24() As String
        Return TextEncoding.GetString(EncodedData, 96294, 24)
    End Function
    Friend Shared Function DecodeAt90528Len58() As String
        Return TextEncoding.GetString(EncodedData, 90528, 58)
    End Function
    Friend Shared Function DecodeAt12272Len56() As String
        Return TextEncoding.GetString(EncodedData, 12272, 56)
    End Function
    Friend Shared Function DecodeAt95088Len78() As String
        Return TextEncoding.GetString(EncodedData, 95088, 78)
    End Function
    Friend Shared Function DecodeAt93808Len60() As String
        Return TextEncoding.GetString(EncodedData, 93808, 60)
    End Function
    Friend Shared Function DecodeAt92812Len82() As String
        Return TextEncoding.GetString(EncodedData, 92812, 82)
    End Function
    Friend Shared Function DecodeAt90992Len38() As String
        Return TextEncoding.GetString(EncodedData, 90992, 38)
    End Function
    Friend Shared Function DecodeAt99028Len28() As String
        Return TextEncoding.GetString(EncodedData, 99028, 28)
    End Function
    ''' <summary>
    ''' Ends at byte 99805. DecodeAt99806Len48 then runs to 99853, and DecodeAt99854Len8 follows
    ''' with no gap.
    ''' </summary>
    Friend Shared Function DecodeAt99784Len22() As String
        Return TextEncoding.GetString(EncodedData, 99784, 22)
    End Function
    Friend Shared Function DecodeAt101116Len74() As String
        Return TextEncoding.GetString(EncodedData, 101116, 74)
    End Function
    Friend Shared Function DecodeAt99924Len20() As String
        Return TextEncoding.GetString(EncodedData, 99924, 20)
    End Function
    ''' <summary>
    ''' Ends at byte 102423, directly before DecodeAt102424Len20.
    ''' </summary>
    Friend Shared Function DecodeAt102396Len28() As String
        Return TextEncoding.GetString(EncodedData, 102396, 28)
    End Function
    Friend Shared Function DecodeAt101802Len20() As String
        Return TextEncoding.GetString(EncodedData, 101802, 20)
    End Function
    Friend Shared Function DecodeAt101546Len20() As String
        Return TextEncoding.GetString(EncodedData, 101546, 20)
    End Function
    Friend Shared Function DecodeAt103118Len34() As String
        Return TextEncoding.GetString(EncodedData, 103118, 34)
    End Function
    Friend Shared Function DecodeAt105024Len40() As String
        Return TextEncoding.GetString(EncodedData, 105024, 40)
    End Function
    Friend Shared Function DecodeAt119286Len34() As String
        Return TextEncoding.GetString(EncodedData, 119286, 34)
    End Function
    Friend Shared Function DecodeAt103626Len28() As String
        Return TextEncoding.GetString(EncodedData, 103626, 28)
    End Function
    ''' <summary>
    ''' Starts 134 bytes after DecodeAt103922Len158 ends at 104079, and ends at 104255.
    ''' </summary>
    Friend Shared Function DecodeAt104214Len42() As String
        Return TextEncoding.GetString(EncodedData, 104214, 42)
    End Function
    Friend Shared Function DecodeAt118842Len36() As String
        Return TextEncoding.GetString(EncodedData, 118842, 36)
    End Function
    Friend Shared Function DecodeAt80820Len40() As String
        Return TextEncoding.GetString(EncodedData, 80820, 40)
    End Function
    Friend Shared Function DecodeAt125178Len20() As String
        Return TextEncoding.GetString(EncodedData, 125178, 20)
    End Function
    ''' <summary>
    ''' Ends at byte 117173. With DecodeAt117120Len14 the two ranges cover 117120 to 117173, 54
    ''' bytes.
    ''' </summary>
    Friend Shared Function DecodeAt117134Len40() As String
        Return TextEncoding.GetString(EncodedData, 117134, 40)
    End Function
    Friend Shared Function DecodeAt116572Len46() As String
        Return TextEncoding.GetString(EncodedData, 116572, 46)
    End Function
    Friend Shared Function DecodeAt115754Len62() As String
        Return TextEncoding.GetString(EncodedData, 115754, 62)
    End Function
    Friend Shared Function DecodeAt114828Len58() As String
        Return TextEncoding.GetString(EncodedData, 114828, 58)
    End Function
    Friend Shared Function DecodeAt113946Len46() As String
        Return TextEncoding.GetString(EncodedData, 113946, 46)
    End Function
    ''' <summary>
    ''' Ends at byte 37869. The last 34 bytes, 37836 to 37869, are not read by DecodeAt37824Len12.
    ''' </summary>
    Friend Shared Function DecodeAt37824Len46() As String
        Return TextEncoding.GetString(EncodedData, 37824, 46)
    End Function
    ''' <summary>
    ''' Reads the first 12 of the 46 bytes of DecodeAt37824Len46.
    ''' </summary>
    Friend Shared Function DecodeAt37824Len12() As String
        Return TextEncoding.GetString(EncodedData, 37824, 12)
    End Function
    Friend Shared Function DecodeAt73676Len40() As String
        Return TextEncoding.GetString(EncodedData, 73676, 40)
    End Function
    Friend Shared Function DecodeAt111150Len110() As String
        Return TextEncoding.GetString(EncodedData, 111150, 110)
    End Function
    Friend Shared Function DecodeAt109270Len34() As String
        Return TextEncoding.GetString(EncodedData, 109270, 34)
    End Function
    ''' <summary>
    ''' Reads the first 8 of the 14 bytes of DecodeAt13942Len14.
    ''' </summary>
    Friend Shared Function DecodeAt13942Len8() As String
        Return TextEncoding.GetString(EncodedData, 13942, 8)
    End Function
    ''' <summary>
    ''' Ends at byte 38555. With DecodeAt38490Len42 the two ranges cover 38490 to 38555, 66 bytes.
    ''' </summary>
    Friend Shared Function DecodeAt38532Len24() As String
        Return TextEncoding.GetString(EncodedData, 38532, 24)
    End Function
    Friend Shared Function DecodeAt24592Len48() As String
        Return TextEncoding.GetString(EncodedData, 24592, 48)
    End Function
    ''' <summary>
    ''' Ends at byte 23741, directly before DecodeAt23742Len16.
    ''' </summary>
    Friend Shared Function DecodeAt23722Len20() As String
        Return TextEncoding.GetString(EncodedData, 23722, 20)
    End Function
    ''' <summary>
    ''' Covers bytes 86270 to 86289. DecodeAt86290Len60 follows with no gap up to 86349, and
    ''' DecodeAt86350Len18 follows that.
    ''' </summary>
    Friend Shared Function DecodeAt86270Len20() As String
        Return TextEncoding.GetString(EncodedData, 86270, 20)
    End Function
    Friend Shared Function DecodeAt23310Len40() As String
        Return TextEncoding.GetString(EncodedData, 23310, 40)
    End Function
    ''' <summary>
    ''' Ends at byte 107431, 198 bytes before DecodeAt107630Len24 starts.
    ''' </summary>
    Friend Shared Function DecodeAt107390Len42() As String
        Return TextEncoding.GetString(EncodedData, 107390, 42)
    End Function
    Friend Shared Function DecodeAt106842Len30() As String
        Return TextEncoding.GetString(EncodedData, 106842, 30)
    End Function
    Friend Shared Function DecodeAt105850Len32() As String
        Return TextEncoding.GetString(EncodedData, 105850, 32)
    End Function
    ''' <summary>
    ''' Ends at byte 411. With DecodeAt394Len4 the two ranges cover 394 to 411, 18 bytes.
    ''' </summary>
    Friend Shared Function DecodeAt398Len14() As String
        Return TextEncoding.GetString(EncodedData, 398, 14)
    End Function
    Friend Shared Function DecodeAt27944Len18() As String
        Return TextEncoding.GetString(EncodedData, 27944, 18)
    End Function
    Friend Shared Function DecodeAt26442Len22() As String
        Return TextEncoding.GetString(EncodedData, 26442, 22)
    End Function
    ''' <summary>
    ''' Ends at byte 27367. With DecodeAt27320Len28 before it, the 48-byte span 27320 to 27367 is
    ''' read in two pieces of 28 and 20 bytes.
    ''' </summary>
    Friend Shared Function DecodeAt27348Len20() As String
        Return TextEncoding.GetString(EncodedData, 27348, 20)
    End Function
End Class
End Namespace
