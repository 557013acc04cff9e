' Holds a block of UTF-16 text that is stored compressed in a byte literal, unpacks it once when
' the class is first used, and hands out fixed slices of it as strings. PackedData is built by
' Decompress, which sizes the output from the header through GetUnpackedSize and fills it through
' Unpack. Unpack reads the header with GetPackedSize and ReadPacked, then either copies stored
' bytes with CopyBytes or runs DecompressLz. Each TextAt function decodes a fixed byte offset and
' byte count of PackedData with TextEncoding. Every accessor therefore depends on PackedData being
' fully unpacked, and on its offsets staying in step with the literal.
Option Strict Off
Option Explicit On

Namespace App.Resources
''' <summary>
''' Every member is Shared, so callers reach the text through the class name.
''' </summary>
Friend NotInheritable Class EmbeddedText

    ''' <summary>
    ''' Built at type initialisation by running Decompress over the literal below. The literal
    ''' begins with a header whose first byte selects the size-field width and whether LZ decoding
    ''' is used, and the unpacked result is the UTF-16 table that the accessors slice. Changing any
    ''' byte of the literal changes the output and can shift every offset the TextAt functions rely
    ''' on. ReadOnly fixes only the array reference; any Friend caller can still change its
    ''' elements.
    ''' </summary>
    Friend Shared ReadOnly PackedData() As Byte = Decompress(New Byte() {3, 235, 10, 0, 0, 38, 23, 0, 0, 0, 0, 128, 162, 76, 0,
    97, 0, 98, 0, 101, 0, 108, 0, 50, 0, 84, 0, 104, 0, 105, 0, 115, 0, 32, 0, 119, 32, 122, 104, 114, 0, 100,
    56, 104, 5, 69, 21, 149, 10, 8, 112, 138, 6, 121, 0, 111, 0, 117, 80, 116, 32, 32, 0, 99, 224, 101, 160, 110,
    80, 112, 88, 97, 0, 110, 138, 12, 117, 32, 105, 16, 115, 0, 106, 192, 138, 198, 116, 120, 108, 152, 32, 40,
    6, 18, 32, 0, 83, 0, 80, 0, 76, 129, 1, 6, 7, 88, 208, 99, 41, 1, 109, 0, 112, 144, 101, 144, 134, 34, 121,
    0, 46, 178, 9, 170, 198, 170, 150, 87, 9, 2, 98, 80, 115, 176, 65, 33, 2, 115, 18, 16, 6, 28, 116, 0, 67,
    10, 15, 6, 3, 117, 33, 1, 32, 129, 1, 114, 160, 99, 208, 115, 176, 6, 15, 108, 169, 2, 111, 0, 182, 170, 117,
    181, 109, 72, 6, 34, 111, 217, 1, 182, 33, 102, 200, 114, 10, 6, 104, 201, 2, 114, 168, 80, 72, 6, 49, 116, 88,
    85, 49, 3, 6, 3, 6, 45, 97, 185, 1, 108, 80, 87, 17, 2, 22, 73, 70, 53, 34, 170, 245, 48, 110, 16, 115, 9, 5,
    182, 35, 101, 0, 120, 89, 2, 111, 0, 114, 121, 3, 32, 0, 38, 24, 97, 89, 2, 107, 16, 32, 169, 1, 14, 76, 116,
    224, 101, 1, 1, 134, 32, 14, 97, 177, 234, 168, 189, 6, 88, 114, 0, 121, 161, 1, 30, 30, 110, 25, 3, 101, 224,
    86, 96, 97, 81, 1, 134, 6, 182, 74, 46, 0, 82, 241, 2, 115, 241, 2, 117, 201, 1, 14, 65, 67, 201, 2, 158,
    105, 62, 51, 166, 50, 69, 109, 21, 215, 168, 169, 3, 115, 57, 7, 134, 64, 65, 145, 1, 6, 102, 105, 225, 1, 97,
    225, 2, 105, 89, 1, 110, 0, 73, 138, 8, 6, 118, 14, 36, 82, 184, 110, 80, 134, 35, 103, 0, 68, 138, 31, 99, 241,
    1, 105, 85, 181, 162, 214, 248, 116, 81, 3, 111, 112, 76, 169, 3, 98, 104, 108, 50, 107, 83, 89, 1, 134, 70, 101,
    217, 8, 80, 208, 111, 0, 102, 200, 108, 168, 79, 162, 15, 166, 87, 66, 185, 1, 116, 138, 13, 88, 172, 117, 209,
    110, 0, 92, 73, 8, 38, 147, 84, 153, 1, 115, 0, 107, 9, 4, 6, 160, 110, 25, 1, 114, 41, 9, 6, 96, 101, 10, 183,
    101, 57, 5, 6, 122, 6, 164, 111, 10, 185, 110, 0, 103, 80, 101, 233, 1, 171, 133, 250, 221, 134, 140, 134, 95,
    111, 177, 3, 99, 145, 1, 114, 80, 134, 37, 58, 128, 13, 0, 10, 0, 6, 1, 66, 129, 1, 99, 129, 1, 38, 33, 6, 60,
    6, 44, 134, 58, 142, 19, 115, 138, 39, 6, 80, 6, 207, 117, 193, 6, 186, 218, 1, 192, 101, 49, 1, 32, 65, 3, 6,
    25, 22, 56, 115, 105, 2, 46, 16, 47, 177, 1, 134, 142, 110, 160, 6, 85, 6, 39, 32, 0, 123, 0, 70, 0, 69, 0, 57,
    0, 49, 0, 53, 24, 2, 32, 88, 213, 48, 32, 45, 0, 48, 0, 55, 0, 52, 0, 51, 0, 45, 24, 65, 0, 66, 0, 56, 40, 134,
    1, 49, 138, 7, 67, 104, 66, 184, 52, 232, 57, 176, 160, 184, 171, 174, 54, 0, 67, 0, 67, 17, 1, 125, 1, 3, 47,
    0, 113, 9, 2, 158, 129, 142, 106, 32, 233, 1, 6, 237, 14, 159, 32, 225, 5, 110, 249, 5, 111, 168, 109, 161, 3, 6,
    52, 134, 110, 32, 121, 16, 97, 171, 237, 250, 247, 113, 2, 6, 67, 32, 10, 128, 32, 249, 9, 111, 240, 134, 75, 115,
    145, 5, 134, 63, 99, 209, 3, 142, 135, 134, 159, 109, 160, 118, 104, 6, 184, 14, 52, 87, 2, 138, 0, 11, 82, 4,
    134, 78, 134, 155, 142, 28, 117, 241, 1, 22, 44, 54, 237, 70, 125, 235, 247, 80, 177, 2, 158, 140, 32, 0, 77,
    225, 2, 110, 16, 103, 241, 1, 134, 39, 6, 14, 6, 252, 27, 120, 4, 99, 10, 45, 134, 23, 110, 185, 2, 32, 56, 134,
    47, 6, 10, 11, 130, 4, 6, 5, 134, 138, 116, 81, 6, 158, 74, 11, 80, 4, 118, 175, 30, 183, 83, 73, 8, 134, 16,
    100, 200, 6, 59, 150, 153, 79, 73, 7, 150, 73, 134, 134, 6, 193, 101, 73, 2, 84, 41, 5, 116, 138, 220, 158, 189,
    87, 3, 19, 1, 134, 130, 48, 0, 125, 41, 7, 134, 30, 43, 226, 4, 80, 153, 1, 6, 170, 101, 81, 219, 174, 237, 113,
    4, 115, 0, 86, 193, 1, 101, 57, 11, 67, 217, 5, 134, 49, 97, 64, 14, 191, 80, 49, 4, 134, 2, 108, 185, 8, 6, 15,
    6, 3, 114, 231, 2, 209, 1, 99, 19, 156, 4, 150, 63, 100, 41, 13, 6, 132, 107, 26, 18, 158, 57, 87, 213, 21, 253,
    155, 160, 1, 134, 14, 6, 136, 32, 217, 23, 111, 10, 220, 71, 97, 2, 116, 145, 6, 119, 32, 121, 34, 55, 150, 86,
    11, 132, 4, 116, 145, 3, 105, 144, 115, 0, 60, 9, 11, 38, 138, 48, 6, 223, 54, 25, 6, 244, 6, 113, 170, 255, 126,
    219, 83, 153, 2, 97, 208, 101, 249, 23, 111, 138, 64, 23, 2, 220, 2, 134, 189, 11, 240, 6, 11, 48, 4, 11, 8, 7,
    134, 89, 134, 140, 11, 34, 6, 112, 57, 1, 142, 89, 142, 162, 134, 61, 123, 190, 6, 11, 136, 5, 112, 185, 7, 91,
    36, 5, 32, 9, 2, 6, 22, 114, 209, 8, 175, 253, 191, 245, 6, 134, 134, 162, 11, 106, 4, 46, 161, 108, 41, 13, 46,
    121, 3, 6, 156, 111, 49, 7, 11, 160, 4, 43, 94, 6, 54, 58, 187, 104, 0, 43, 58, 4, 27, 142, 5, 134, 29, 6, 123,
    11, 124, 4, 6, 81, 11, 66, 6, 97, 217, 5, 142, 133, 46, 138, 111, 104, 169, 8, 6, 249, 14, 21, 213, 255, 190,
    214, 27, 236, 7, 46, 153, 11, 112, 33, 3, 83, 209, 5, 134, 65, 142, 108, 6, 226, 134, 3, 6, 63, 6, 84, 11, 18, 4,
    134, 41, 107, 248, 7, 111, 34, 195, 155, 64, 1, 123, 118, 6, 11, 12, 7, 55, 2, 115, 0, 78, 81, 2, 120, 209, 14,
    75, 120, 5, 79, 19, 86, 6, 111, 9, 9, 214, 183, 155, 163, 100, 162, 144, 6, 236, 76, 121, 3, 103, 16, 134, 85,
    27, 246, 6, 182, 240, 30, 177, 115, 10, 68, 11, 52, 6, 67, 41, 1, 142, 80, 134, 203, 117, 185, 1, 11, 130, 7,
    110, 0, 6, 26, 11, 24, 9, 11, 56, 4, 97, 0, 100, 73, 21, 120, 117, 123, 109, 247, 169, 4, 101, 34, 60, 80, 217,
    4, 6, 26, 11, 78, 4, 32, 10, 124, 134, 123, 115, 9, 1, 171, 204, 1, 219, 180, 2, 142, 101, 108, 9, 9, 99, 81,
    2, 43, 98, 4, 32, 249, 34, 6, 118, 117, 80, 11, 84, 5, 6, 118, 117, 209, 8, 6, 27, 134, 150, 136, 178, 226, 245,
    39, 0, 65, 121, 2, 100, 0, 47, 249, 27, 101, 176, 111, 0, 27, 130, 5, 142, 177, 103, 49, 11, 97, 88, 115, 0,
    39, 193, 9, 150, 24, 11, 112, 9, 11, 164, 5, 118, 81, 1, 105, 25, 3, 158, 192, 134, 21, 187, 187, 219, 251, 6,
    114, 11, 248, 4, 32, 129, 5, 6, 126, 134, 147, 111, 152, 11, 96, 9, 134, 34, 101, 48, 30, 89, 134, 94, 80, 153,
    1, 134, 248, 6, 75, 115, 113, 2, 174, 7, 85, 201, 6, 6, 22, 158, 70, 75, 120, 8, 46, 97, 33, 38, 4, 6, 15, 14,
    197, 254, 126, 111, 189, 68, 42, 115, 6, 26, 6, 7, 134, 92, 27, 56, 7, 134, 63, 134, 5, 32, 201, 1, 107, 172, 4,
    6, 49, 6, 175, 11, 110, 9, 11, 110, 7, 46, 209, 32, 134, 122, 11, 126, 4, 6, 137, 114, 153, 5, 11, 70, 5, 46,
    145, 38, 109, 65, 3, 54, 164, 219, 170, 1, 190, 52, 32, 122, 125, 251, 255, 0, 38, 49, 32, 121, 1, 6, 228, 139,
    94, 4, 134, 66, 118, 105, 3, 107, 113, 11, 142, 13, 11, 10, 10, 11, 150, 8, 134, 12, 73, 177, 4, 30, 74, 101,
    97, 5, 43, 64, 8, 150, 114, 134, 54, 11, 166, 4, 6, 91, 59, 112, 7, 54, 48, 150, 122, 91, 158, 4, 11, 204, 8,
    6, 1, 239, 255, 219, 221, 203, 160, 0, 14, 142, 11, 64, 10, 11, 254, 4, 46, 19, 0, 9, 6, 13, 6, 195, 11, 2, 4,
    134, 70, 6, 162, 134, 44, 6, 51, 134, 97, 6, 42, 11, 228, 8, 11, 144, 5, 11, 58, 5, 99, 57, 12, 43, 72, 9, 32,
    137, 26, 11, 218, 10, 11, 78, 4, 32, 65, 3, 6, 159, 142, 95, 118, 153, 4, 182, 219, 187, 237, 110, 137, 18, 134,
    162, 112, 97, 13, 190, 190, 108, 161, 4, 6, 24, 14, 29, 100, 201, 4, 134, 24, 112, 217, 10, 11, 188, 8, 134, 49,
    139, 186, 8, 58, 10, 45, 30, 139, 75, 108, 10, 85, 177, 8, 134, 43, 80, 41, 2, 59, 66, 8, 115, 169, 11, 6, 40,
    239, 223, 247, 255, 134, 183, 142, 148, 150, 240, 11, 26, 8, 112, 25, 2, 27, 196, 11, 11, 168, 9, 11, 52, 4, 134,
    106, 6, 11, 27, 108, 5, 14, 154, 32, 33, 26, 11, 68, 13, 11, 62, 4, 59, 192, 11, 134, 46, 114, 1, 14, 11, 80, 5,
    27, 40, 9, 14, 244, 134, 78, 134, 19, 6, 2, 6, 90, 11, 110, 9, 134, 246, 46, 114, 238, 253, 244, 189, 44, 209,
    14, 134, 8, 11, 118, 5, 117, 153, 15, 6, 3, 54, 68, 6, 35, 115, 193, 5, 134, 192, 134, 82, 6, 4, 27, 18, 8, 11,
    114, 10, 103, 0, 6, 17, 84, 233, 4, 11, 106, 13, 6, 8, 134, 155, 43, 146, 7, 46, 19, 94, 7, 11, 168, 6, 6, 69,
    11, 2, 6, 112, 213, 250, 109, 255, 168, 114, 10, 88, 111, 137, 4, 71, 16, 11, 242, 9, 112, 160, 111, 169, 12, 30,
    85, 134, 73, 38, 86, 46, 84, 11, 246, 8, 115, 185, 20, 59, 34, 8, 78, 81, 1, 6, 124, 103, 32, 142, 72, 251, 110,
    0, 46, 13, 142, 79, 59, 218, 8, 46, 35, 154, 251, 127, 190, 32, 193, 22, 112, 233, 21, 142, 9, 115, 0, 190, 232,
    142, 40, 43, 148, 8, 79, 193, 9, 43, 98, 5, 43, 126, 8, 158, 20, 134, 67, 11, 96, 13, 134, 104, 134, 126, 134,
    59, 6, 192, 6, 120, 6, 180, 105, 0, 43, 0, 14, 134, 125, 11, 16, 5, 215, 3, 146, 7, 46, 126, 32, 255, 251, 31,
    159, 35, 144, 11, 11, 118, 8, 139, 150, 14, 11, 184, 10, 6, 116, 6, 173, 11, 210, 4, 27, 80, 8, 142, 56, 142,
    112, 116, 137, 33, 11, 84, 11, 134, 169, 27, 190, 11, 6, 9, 134, 153, 6, 241, 11, 178, 6, 11, 214, 7, 134, 98,
    32, 0, 78, 129, 11, 6, 212, 142, 151, 150, 67, 43, 78, 7, 92, 0, 190, 170, 218, 245, 70, 209, 6, 11, 178, 4,
    134, 237, 134, 27, 11, 194, 12, 120, 81, 11, 108, 19, 10, 10, 102, 120, 117, 9, 21, 116, 33, 1, 97, 241, 25, 105,
    73, 15, 134, 187, 111, 241, 8, 134, 84, 11, 130, 4, 107, 33, 11, 39, 33, 1, 134, 24, 6, 81, 234, 246, 255, 223,
    104, 19, 142, 6, 98, 217, 10, 116, 209, 6, 11, 100, 6, 43, 214, 4, 112, 216, 11, 66, 4, 101, 33, 10, 134, 215,
    11, 164, 8, 6, 39, 6, 8, 27, 148, 6, 6, 195, 27, 4, 6, 134, 101, 43, 30, 5, 11, 176, 4, 11, 122, 6, 6, 59, 11,
    36, 4, 134, 9, 158, 30, 11, 250, 5, 110, 65, 10, 255, 239, 245, 191, 134, 106, 11, 8, 7, 139, 122, 0, 134, 54,
    134, 234, 6, 41, 6, 48, 6, 74, 134, 30, 6, 2, 11, 200, 5, 6, 6, 115, 185, 2, 43, 26, 4, 134, 38, 150, 129, 46,
    17, 30, 110, 145, 3, 6, 10, 6, 108, 6, 217, 6, 103, 134, 48, 11, 66, 4, 134, 39, 158, 167, 6, 41, 99, 77, 215,
    170, 234, 57, 2, 117, 177, 3, 11, 198, 5, 100, 0, 75, 108, 14, 38, 49, 18, 134, 109, 6, 13, 108, 19, 86, 6, 110,
    233, 4, 134, 83, 109, 241, 18, 95, 19, 230, 7, 99, 233, 4, 114, 56, 105, 193, 5, 101, 154, 7, 67, 65, 1, 134,
    70, 239, 235, 85, 245, 134, 50, 134, 94, 6, 3, 27, 160, 17, 79, 162, 187, 75, 56, 12, 6, 41, 6, 27, 134, 82,
    87, 25, 8, 114, 145, 59, 6, 191, 11, 120, 15, 6, 7, 115, 170, 213, 77, 138, 28, 69, 33, 16, 101, 249, 2, 46,
    137, 6, 120, 16, 6, 163, 11, 126, 12, 237, 198, 223, 154, 11, 0, 6, 108, 17, 53, 6, 60, 101, 193, 16, 6, 22,
    27, 120, 12, 80, 137, 8, 134, 2, 108, 0, 38, 177, 2, 6, 82, 14, 129, 134, 25, 11, 202, 7, 11, 60, 17, 75, 226,
    9, 95, 9, 4, 27, 12, 6, 107, 200, 78, 145, 1, 11, 4, 10, 32, 0, 250, 122, 239, 239, 62, 57, 2, 110, 138, 246,
    46, 89, 134, 36, 134, 75, 158, 88, 98, 201, 1, 99, 49, 3, 11, 136, 4, 6, 50, 134, 250, 110, 97, 10, 11, 42, 8,
    6, 189, 142, 93, 32, 25, 5, 134, 194, 6, 140, 14, 158, 11, 50, 5, 6, 12, 43, 126, 13, 39, 41, 2, 11, 0, 5, 234,
    254, 187, 238, 108, 241, 21, 32, 105, 30, 111, 1, 8, 134, 213, 11, 82, 18, 112, 209, 11, 11, 204, 6, 6, 136, 22,
    138, 134, 157, 158, 93, 54, 167, 46, 101, 187, 140, 0, 38, 185, 6, 134, 83, 150, 35, 40, 225, 5, 41, 249, 1,
    134, 86, 107, 244, 18, 80, 209, 7, 14, 204, 255, 237, 223, 191, 134, 191, 59, 112, 5, 139, 250, 0, 11, 34, 6,
    11, 108, 6, 134, 235, 6, 2, 6, 213, 43, 188, 6, 39, 233, 65, 11, 112, 14, 39, 201, 9, 134, 201, 134, 117, 11,
    54, 19, 43, 100, 14, 6, 35, 22, 107, 158, 25, 49, 19, 2, 4, 134, 76, 158, 88, 11, 52, 5, 43, 36, 7, 6, 123,
    123, 2, 7, 27, 144, 9, 83, 247, 123, 253, 190, 145, 6, 11, 170, 10, 134, 42, 115, 65, 9, 11, 94, 4, 158, 112,
    30, 25, 11, 186, 12, 142, 62, 82, 41, 8, 59, 242, 8, 22, 226, 155, 234, 8, 32, 9, 21, 105, 138, 104, 11, 16, 7,
    6, 163, 6, 227, 6, 232, 6, 37, 115, 33, 7, 22, 16, 107, 122, 5, 187, 80, 0, 6, 101, 109, 223, 254, 223, 255, 153,
    15, 150, 123, 11, 74, 13, 6, 85, 134, 20, 101, 233, 11, 54, 120, 38, 225, 6, 6, 8, 6, 91, 62, 93, 6, 38, 134,
    18, 11, 108, 4, 11, 152, 7, 6, 165, 6, 2, 6, 114, 134, 116, 105, 129, 4, 134, 242, 6, 46, 11, 108, 4, 6, 11, 134,
    108, 27, 6, 5, 134, 68, 139, 152, 8, 239, 87, 255, 255, 171, 36, 1, 139, 86, 0, 134, 93, 134, 19, 100, 33, 12,
    6, 113, 134, 26, 166, 111, 11, 206, 5, 11, 62, 14, 108, 41, 2, 98, 10, 83, 32, 19, 178, 9, 123, 182, 10, 27,
    112, 8, 139, 40, 12, 142, 44, 46, 57, 6, 151, 11, 184, 9, 11, 42, 6, 11, 4, 5, 6, 72, 6, 10, 27, 214, 10, 6,
    105, 134, 3, 253, 235, 59, 128, 134, 38, 32, 201, 7, 75, 68, 21, 166, 39, 134, 93, 6, 209, 190, 88, 6, 102, 43,
    212, 8, 46, 241, 76, 46, 89, 76, 6, 1, 11, 162, 11, 91, 76, 5, 11, 132, 8, 101, 1, 50, 150, 11, 59, 74, 4, 116,
    0, 105, 0, 111, 0, 110, 0})

    ''' <summary>
    ''' UTF-16 little-endian uses two bytes per character, so every offset and length below is an
    ''' even byte count. A length of 32 yields a 16-character string. Swapping this encoding would
    ''' misread every slice.
    ''' </summary>
    Friend Shared ReadOnly TextEncoding As System.Text.Encoding = System.Text.Encoding.Unicode

    ''' <summary>
    ''' Each accessor decodes the bytes from offset up to offset + length - 1 of PackedData; here
    ''' that is bytes 592 through 623, giving 16 characters. The name records the offset and the
    ''' byte length, so moving a slice means updating both the name and the arguments. Each call
    ''' builds a new string; nothing is cached.
    ''' </summary>
    Friend Shared Function TextAt592Len32() As String
        Return TextEncoding.GetString(PackedData, 592, 32)
    End Function
    Friend Shared Function TextAt5256Len42() As String
        Return TextEncoding.GetString(PackedData, 5256, 42)
    End Function
    Friend Shared Function TextAt3888Len162() As String
        Return TextEncoding.GetString(PackedData, 3888, 162)
    End Function
    Friend Shared Function TextAt5144Len22() As String
        Return TextEncoding.GetString(PackedData, 5144, 22)
    End Function
    ''' <summary>
    ''' Covers bytes 226 through 325. TextAt226Len14 returns its first 7 characters. TextAt248Len78
    ''' returns its last 39 characters, because 248 + 78 = 326 as well.
    ''' </summary>
    Friend Shared Function TextAt226Len100() As String
        Return TextEncoding.GetString(PackedData, 226, 100)
    End Function
    Friend Shared Function TextAt5190Len58() As String
        Return TextEncoding.GetString(PackedData, 5190, 58)
    End Function
    Friend Shared Function TextAt4136Len28() As String
        Return TextEncoding.GetString(PackedData, 4136, 28)
    End Function
    Friend Shared Function TextAt2800Len30() As String
        Return TextEncoding.GetString(PackedData, 2800, 30)
    End Function
    Friend Shared Function TextAt3850Len38() As String
        Return TextEncoding.GetString(PackedData, 3850, 38)
    End Function
    Friend Shared Function TextAt1666Len32() As String
        Return TextEncoding.GetString(PackedData, 1666, 32)
    End Function
    Friend Shared Function TextAt832Len64() As String
        Return TextEncoding.GetString(PackedData, 832, 64)
    End Function
    Friend Shared Function TextAt4836Len66() As String
        Return TextEncoding.GetString(PackedData, 4836, 66)
    End Function
    Friend Shared Function TextAt3296Len46() As String
        Return TextEncoding.GetString(PackedData, 3296, 46)
    End Function
    Friend Shared Function TextAt1382Len64() As String
        Return TextEncoding.GetString(PackedData, 1382, 64)
    End Function
    Friend Shared Function TextAt2740Len60() As String
        Return TextEncoding.GetString(PackedData, 2740, 60)
    End Function
    ''' <summary>
    ''' Covers bytes 700 through 743. TextAt700Len2 returns only its first character. TextAt702Len34
    ''' covers bytes 702 to 735 and so also lies inside this range.
    ''' </summary>
    Friend Shared Function TextAt700Len44() As String
        Return TextEncoding.GetString(PackedData, 700, 44)
    End Function
    Friend Shared Function TextAt700Len2() As String
        Return TextEncoding.GetString(PackedData, 700, 2)
    End Function
    Friend Shared Function TextAt5086Len58() As String
        Return TextEncoding.GetString(PackedData, 5086, 58)
    End Function
    Friend Shared Function TextAt2266Len38() As String
        Return TextEncoding.GetString(PackedData, 2266, 38)
    End Function
    Friend Shared Function TextAt4902Len76() As String
        Return TextEncoding.GetString(PackedData, 4902, 76)
    End Function
    Friend Shared Function TextAt804Len8() As String
        Return TextEncoding.GetString(PackedData, 804, 8)
    End Function
    Friend Shared Function TextAt248Len78() As String
        Return TextEncoding.GetString(PackedData, 248, 78)
    End Function
    Friend Shared Function TextAt5048Len38() As String
        Return TextEncoding.GetString(PackedData, 5048, 38)
    End Function
    Friend Shared Function TextAt4196Len234() As String
        Return TextEncoding.GetString(PackedData, 4196, 234)
    End Function
    Friend Shared Function TextAt2622Len30() As String
        Return TextEncoding.GetString(PackedData, 2622, 30)
    End Function
    Friend Shared Function TextAt1002Len102() As String
        Return TextEncoding.GetString(PackedData, 1002, 102)
    End Function
    ''' <summary>
    ''' Shares its start with TextAt1446Len28, which returns the first 14 of these 18 characters.
    ''' </summary>
    Friend Shared Function TextAt1446Len36() As String
        Return TextEncoding.GetString(PackedData, 1446, 36)
    End Function
    Friend Shared Function TextAt196Len30() As String
        Return TextEncoding.GetString(PackedData, 196, 30)
    End Function
    ''' <summary>
    ''' Shares its start with TextAt4574Len28, which returns the first 14 of these 18 characters.
    ''' </summary>
    Friend Shared Function TextAt4574Len36() As String
        Return TextEncoding.GetString(PackedData, 4574, 36)
    End Function
    Friend Shared Function TextAt5248Len8() As String
        Return TextEncoding.GetString(PackedData, 5248, 8)
    End Function
    Friend Shared Function TextAt2064Len88() As String
        Return TextEncoding.GetString(PackedData, 2064, 88)
    End Function
    Friend Shared Function TextAt2032Len12() As String
        Return TextEncoding.GetString(PackedData, 2032, 12)
    End Function
    Friend Shared Function TextAt4610Len48() As String
        Return TextEncoding.GetString(PackedData, 4610, 48)
    End Function
    Friend Shared Function TextAt338Len98() As String
        Return TextEncoding.GetString(PackedData, 338, 98)
    End Function
    Friend Shared Function TextAt5178Len12() As String
        Return TextEncoding.GetString(PackedData, 5178, 12)
    End Function
    Friend Shared Function TextAt3342Len248() As String
        Return TextEncoding.GetString(PackedData, 3342, 248)
    End Function
    Friend Shared Function TextAt1300Len50() As String
        Return TextEncoding.GetString(PackedData, 1300, 50)
    End Function
    Friend Shared Function TextAt5458Len132() As String
        Return TextEncoding.GetString(PackedData, 5458, 132)
    End Function
    Friend Shared Function TextAt1554Len58() As String
        Return TextEncoding.GetString(PackedData, 1554, 58)
    End Function
    Friend Shared Function TextAt5590Len274() As String
        Return TextEncoding.GetString(PackedData, 5590, 274)
    End Function
    Friend Shared Function TextAt3806Len44() As String
        Return TextEncoding.GetString(PackedData, 3806, 44)
    End Function
    Friend Shared Function TextAt2152Len60() As String
        Return TextEncoding.GetString(PackedData, 2152, 60)
    End Function
    ''' <summary>
    ''' Starts at the very first unpacked byte and yields 6 characters.
    ''' </summary>
    Friend Shared Function TextAt0Len12() As String
        Return TextEncoding.GetString(PackedData, 0, 12)
    End Function
    Friend Shared Function TextAt5298Len160() As String
        Return TextEncoding.GetString(PackedData, 5298, 160)
    End Function
    Friend Shared Function TextAt624Len52() As String
        Return TextEncoding.GetString(PackedData, 624, 52)
    End Function
    Friend Shared Function TextAt4978Len62() As String
        Return TextEncoding.GetString(PackedData, 4978, 62)
    End Function
    Friend Shared Function TextAt3636Len58() As String
        Return TextEncoding.GetString(PackedData, 3636, 58)
    End Function
    Friend Shared Function TextAt1104Len196() As String
        Return TextEncoding.GetString(PackedData, 1104, 196)
    End Function
    Friend Shared Function TextAt3776Len30() As String
        Return TextEncoding.GetString(PackedData, 3776, 30)
    End Function
    Friend Shared Function TextAt4164Len32() As String
        Return TextEncoding.GetString(PackedData, 4164, 32)
    End Function
    Friend Shared Function TextAt2722Len18() As String
        Return TextEncoding.GetString(PackedData, 2722, 18)
    End Function
    Friend Shared Function TextAt226Len14() As String
        Return TextEncoding.GetString(PackedData, 226, 14)
    End Function
    Friend Shared Function TextAt4574Len28() As String
        Return TextEncoding.GetString(PackedData, 4574, 28)
    End Function
    Friend Shared Function TextAt1446Len28() As String
        Return TextEncoding.GetString(PackedData, 1446, 28)
    End Function
    Friend Shared Function TextAt5166Len12() As String
        Return TextEncoding.GetString(PackedData, 5166, 12)
    End Function
    Friend Shared Function TextAt2652Len70() As String
        Return TextEncoding.GetString(PackedData, 2652, 70)
    End Function
    Friend Shared Function TextAt326Len12() As String
        Return TextEncoding.GetString(PackedData, 326, 12)
    End Function
    Friend Shared Function TextAt484Len44() As String
        Return TextEncoding.GetString(PackedData, 484, 44)
    End Function
    Friend Shared Function TextAt2232Len12() As String
        Return TextEncoding.GetString(PackedData, 2232, 12)
    End Function
    Friend Shared Function TextAt1712Len320() As String
        Return TextEncoding.GetString(PackedData, 1712, 320)
    End Function
    Friend Shared Function TextAt4738Len36() As String
        Return TextEncoding.GetString(PackedData, 4738, 36)
    End Function
    Friend Shared Function TextAt4828Len8() As String
        Return TextEncoding.GetString(PackedData, 4828, 8)
    End Function
    Friend Shared Function TextAt5040Len8() As String
        Return TextEncoding.GetString(PackedData, 5040, 8)
    End Function
    Friend Shared Function TextAt4702Len22() As String
        Return TextEncoding.GetString(PackedData, 4702, 22)
    End Function
    Friend Shared Function TextAt4120Len16() As String
        Return TextEncoding.GetString(PackedData, 4120, 16)
    End Function
    Friend Shared Function TextAt3590Len46() As String
        Return TextEncoding.GetString(PackedData, 3590, 46)
    End Function
    Friend Shared Function TextAt1510Len44() As String
        Return TextEncoding.GetString(PackedData, 1510, 44)
    End Function
    Friend Shared Function TextAt12Len140() As String
        Return TextEncoding.GetString(PackedData, 12, 140)
    End Function
    Friend Shared Function TextAt1350Len32() As String
        Return TextEncoding.GetString(PackedData, 1350, 32)
    End Function
    Friend Shared Function TextAt3746Len30() As String
        Return TextEncoding.GetString(PackedData, 3746, 30)
    End Function
    Friend Shared Function TextAt2304Len32() As String
        Return TextEncoding.GetString(PackedData, 2304, 32)
    End Function
    Friend Shared Function TextAt4504Len14() As String
        Return TextEncoding.GetString(PackedData, 4504, 14)
    End Function
    Friend Shared Function TextAt676Len24() As String
        Return TextEncoding.GetString(PackedData, 676, 24)
    End Function
    Friend Shared Function TextAt4724Len14() As String
        Return TextEncoding.GetString(PackedData, 4724, 14)
    End Function
    Friend Shared Function TextAt2212Len20() As String
        Return TextEncoding.GetString(PackedData, 2212, 20)
    End Function
    Friend Shared Function TextAt4774Len14() As String
        Return TextEncoding.GetString(PackedData, 4774, 14)
    End Function
    Friend Shared Function TextAt812Len20() As String
        Return TextEncoding.GetString(PackedData, 812, 20)
    End Function
    Friend Shared Function TextAt1698Len14() As String
        Return TextEncoding.GetString(PackedData, 1698, 14)
    End Function
    Friend Shared Function TextAt3694Len52() As String
        Return TextEncoding.GetString(PackedData, 3694, 52)
    End Function
    Friend Shared Function TextAt1482Len28() As String
        Return TextEncoding.GetString(PackedData, 1482, 28)
    End Function
    Friend Shared Function TextAt2244Len22() As String
        Return TextEncoding.GetString(PackedData, 2244, 22)
    End Function
    Friend Shared Function TextAt436Len48() As String
        Return TextEncoding.GetString(PackedData, 436, 48)
    End Function
    Friend Shared Function TextAt4518Len56() As String
        Return TextEncoding.GetString(PackedData, 4518, 56)
    End Function
    ''' <summary>
    ''' Ends at byte 5926 (5874 + 52), the furthest any accessor reaches. The unpacked array must be
    ''' at least that long, or GetString throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend Shared Function TextAt5874Len52() As String
        Return TextEncoding.GetString(PackedData, 5874, 52)
    End Function
    Friend Shared Function TextAt4050Len70() As String
        Return TextEncoding.GetString(PackedData, 4050, 70)
    End Function
    Friend Shared Function TextAt4430Len74() As String
        Return TextEncoding.GetString(PackedData, 4430, 74)
    End Function
    Friend Shared Function TextAt3874Len14() As String
        Return TextEncoding.GetString(PackedData, 3874, 14)
    End Function
    Friend Shared Function TextAt4788Len40() As String
        Return TextEncoding.GetString(PackedData, 4788, 40)
    End Function
    Friend Shared Function TextAt744Len68() As String
        Return TextEncoding.GetString(PackedData, 744, 68)
    End Function
    Friend Shared Function TextAt2336Len34() As String
        Return TextEncoding.GetString(PackedData, 2336, 34)
    End Function
    Friend Shared Function TextAt114Len14() As String
        Return TextEncoding.GetString(PackedData, 114, 14)
    End Function
    Friend Shared Function TextAt702Len34() As String
        Return TextEncoding.GetString(PackedData, 702, 34)
    End Function
    Friend Shared Function TextAt152Len44() As String
        Return TextEncoding.GetString(PackedData, 152, 44)
    End Function
    Friend Shared Function TextAt528Len64() As String
        Return TextEncoding.GetString(PackedData, 528, 64)
    End Function
    Friend Shared Function TextAt1612Len54() As String
        Return TextEncoding.GetString(PackedData, 1612, 54)
    End Function
    ''' <summary>
    ''' A prefix of TextAt248Len78: the same start, but only 22 characters.
    ''' </summary>
    Friend Shared Function TextAt248Len44() As String
        Return TextEncoding.GetString(PackedData, 248, 44)
    End Function
    Friend Shared Function TextAt5864Len10() As String
        Return TextEncoding.GetString(PackedData, 5864, 10)
    End Function
    Friend Shared Function TextAt3068Len228() As String
        Return TextEncoding.GetString(PackedData, 3068, 228)
    End Function
    Friend Shared Function TextAt4658Len22() As String
        Return TextEncoding.GetString(PackedData, 4658, 22)
    End Function
    Friend Shared Function TextAt896Len106() As String
        Return TextEncoding.GetString(PackedData, 896, 106)
    End Function
    Friend Shared Function TextAt2830Len238() As String
        Return TextEncoding.GetString(PackedData, 2830, 238)
    End Function
    Friend Shared Function TextAt2370Len252() As String
        Return TextEncoding.GetString(PackedData, 2370, 252)
    End Function
    Friend Shared Function TextAt4680Len22() As String
        Return TextEncoding.GetString(PackedData, 4680, 22)
    End Function
    Friend Shared Function TextAt2044Len20() As String
        Return TextEncoding.GetString(PackedData, 2044, 20)
    End Function


    ''' <summary>
    ''' An explicit Shared constructor, even an empty one, makes the runtime run the field
    ''' initialisers, and so Decompress, at the first access to the class rather than at an earlier
    ''' point of its choosing. If Decompress throws there, every later use of the class fails with
    ''' TypeInitializationException.
    ''' </summary>
    Shared Sub New()
    End Sub

    ''' <summary>
    ''' Sizes the output from the header alone, then unpacks into it starting at position 0.
    ''' Unpack's return value is ignored: with an unrecognised header it returns 0, and the array
    ''' stays all zeros at whatever size GetUnpackedSize reported. An unpacked size of 0 declares
    ''' the array with upper bound -1, which makes it empty.
    ''' </summary>
    Friend Shared Function Decompress(ByVal sourceData As Byte()) As Byte()
        Dim destinationData(GetUnpackedSize(sourceData, 0) - 1) As Byte
        Unpack(sourceData, 0, destinationData, 0)

        Return destinationData
    End Function

    ''' <summary>
    ''' Assembles an unsigned little-endian value from 1 to 4 bytes; for example, bytes 1, 2 with
    ''' length 2 give 1 + (2 &lt;&lt; 8) = 513. Any other length returns 0 without touching the
    ''' array. The caller must keep pos + length - 1 inside data, or indexing throws
    ''' IndexOutOfRangeException.
    ''' </summary>
    Friend Shared Function ReadPacked(ByVal data As Byte(), ByVal pos As Integer, ByVal length As Integer) As UInt32
        Select Case length
            Case 4
                ' Each higher byte is widened with CUInt before shifting, so the shift works on 32
                ' bits instead of a Byte. Adding the first byte to a UInteger widens it too.
                Return data(pos) + (CUInt(data(pos + 1)) << 8) + (CUInt(data(pos + 2)) << 16) + (CUInt(data(pos + 3)) << 24)
            Case 3
                Return data(pos) + (CUInt(data(pos + 1)) << 8) + (CUInt(data(pos + 2)) << 16)
            Case 2
                Return data(pos) + (CUInt(data(pos + 1)) << 8)
            Case 1
                Return data(pos)
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Copies forward one byte at a time. When source and destination are the same array and the
    ''' source lies behind the destination, bytes written earlier in the same call are read again.
    ''' This is what lets an LZ back-reference repeat a short pattern: an offset of 2 with length 6
    ''' turns "ab" into "ababab". A length of 0 or less copies nothing.
    ''' </summary>
    Friend Shared Sub CopyBytes(ByVal sourceData As Byte(), ByVal sourcePos As Integer, ByVal destinationData As Byte(), ByVal destinationPos As Integer, ByVal length As Integer)
        For i As Integer = 0 To length - 1
            destinationData(destinationPos + i) = sourceData(sourcePos + i)
        Next
    End Sub

    ''' <summary>
    ''' Two header forms exist. If the first four bytes equal 961696590, the unpacked size is a
    ''' 32-bit field at pos + 12. Otherwise the value-2 bit of the first byte picks 4-byte size
    ''' fields over 1-byte ones, and the unpacked size follows the packed-size field at pos + 1 + s.
    ''' Example: with s = 1 it is the single byte at pos + 2.
    ''' </summary>
    Friend Shared Function GetUnpackedSize(ByVal data As Byte(), ByVal pos As Integer) As Integer
        If ReadPacked(data, pos, 4) <> 961696590UI Then
            Dim s As Integer = If((data(pos) And 2) = 2, 4, 1)
            Dim u As UInt32 = ReadPacked(data, pos + s + 1, s)
            ' Keeps only the low s bytes. With s = 1 the mask shift is 24, giving 0xFF; with s = 4
            ' the shift is 0, keeping all 32 bits. CInt throws OverflowException if the value
            ' exceeds Integer.MaxValue.
            Return CInt(u And (&HFFFFFFFFUI >> ((4 - s) * 8)))
        End If

        Return CInt(ReadPacked(data, pos + 12, 4))
    End Function

    ''' <summary>
    ''' Uses the same header layout as GetUnpackedSize. Here the packed size sits directly after the
    ''' flag byte at pos + 1, or at pos + 8 in the four-byte-magic form.
    ''' </summary>
    Friend Shared Function GetPackedSize(ByVal data As Byte(), ByVal pos As Integer) As Integer
        If ReadPacked(data, pos, 4) <> 961696590UI Then
            Dim s As Integer = If((data(pos) And 2) = 2, 4, 1)
            Dim u As UInt32 = ReadPacked(data, pos + 1, s)
            Return CInt(u And (&HFFFFFFFFUI >> ((4 - s) * 8)))
        End If

        Return CInt(ReadPacked(data, pos + 8, 4))
    End Function

    ''' <summary>
    ''' Decodes an LZ stream driven by 32-bit control words read lowest bit first. A 1 bit means the
    ''' next token is a back-reference or a run, and a 0 bit means literal bytes. The word carries a
    ''' sentinel bit, so when flags has shifted down to exactly 1 its data bits are spent and the
    ''' next 4 source bytes are a new control word. Back-references read earlier output in
    ''' destination, so destination must already hold destinationPos + destinationLength bytes.
    ''' bitCount is only tested for zero.
    ''' </summary>
    Friend Shared Sub DecompressLz(ByVal source As Byte(), ByVal pos As Integer, ByVal bitCount As Integer, ByVal destination As Byte(), ByVal destinationPos As Integer, ByVal destinationLength As Integer)
        Dim i As Integer = pos
        Dim o As Integer = destinationPos
        Dim endPos As Integer = destinationPos + destinationLength
        ' The main loop writes four literal bytes at a time whatever the true count. Leaving the
        ' loop once o reaches endPos - 3 keeps those writes inside the destination, and the tail
        ' loop finishes the last bytes one at a time.
        Dim endFast As Integer = endPos - 3
        ' Starting at the sentinel value 1 forces the first pass to read a control word.
        Dim flags As UInt32 = 1UI

        If bitCount = 0 OrElse destinationLength = 0 Then Exit Sub

        ' Outputs of 3 bytes or fewer never enter the main loop: the first control word is skipped
        ' and the source bytes are taken as plain literals. Example: destinationLength 2 makes
        ' endFast = destinationPos - 1, so the code copies source bytes pos + 4 and pos + 5.
        If o >= endFast Then
            i += 4

            Do While o < endPos
                destination(o) = source(i)
                o += 1
                i += 1
            Loop

            Exit Sub
        End If

        Do
            If flags = 1UI Then
                flags = ReadPacked(source, i, 4)
                i += 4
            End If

            ' Reads four bytes ahead. Each branch uses only the low 1 to 4 of them and advances i
            ' by what it actually consumed, so source must extend at least 3 bytes past i.
            Dim u As UInt32 = ReadPacked(source, i, 4)

            If (flags And 1UI) = 1UI Then
                flags >>= 1
                Dim matchPos As UInt32

                ' Low bits 00 mark a one-byte token: the offset is the top 6 bits and the length
                ' is fixed at 3. Example: byte 20 has 20 And 3 = 0, so it copies 3 bytes from 20
                ' >> 2 = 5 bytes back.
                If (u And 3UI) = 0UI Then
                    matchPos = (u And 255UI) >> 2
                    CopyBytes(destination, o - CInt(matchPos), destination, o, 3)
                    o += 3
                    i += 1
                ElseIf (u And 2UI) = 0UI Then
                    matchPos = (u And 65535UI) >> 2
                    CopyBytes(destination, o - CInt(matchPos), destination, o, 3)
                    o += 3
                    i += 2
                Else
                    Dim matchLength As UInt32

                    ' Low bits 10 mark a two-byte token: bits 2 to 5 hold the length minus 3 (so 3
                    ' to 18), and bits 6 to 15 hold the offset. Example: u16 = 134 gives length
                    ' (33 And 15) + 3 = 4 and offset 134 >> 6 = 2, repeating the last two bytes
                    ' twice.
                    If (u And 1UI) = 0UI Then
                        matchPos = (u And 65535UI) >> 6
                        matchLength = ((u >> 2) And 15UI) + 3UI
                        CopyBytes(destination, o - CInt(matchPos), destination, o, CInt(matchLength))
                        o += CInt(matchLength)
                        i += 2
                    ElseIf (u And 4UI) = 0UI Then
                        matchPos = (u And 16777215UI) >> 8
                        matchLength = ((u >> 3) And 31UI) + 3UI
                        CopyBytes(destination, o - CInt(matchPos), destination, o, CInt(matchLength))
                        o += CInt(matchLength)
                        i += 3
                    ElseIf (u And 8UI) = 0UI Then
                        matchPos = u >> 15

                        If matchPos <> 0UI Then
                            matchLength = ((u >> 4) And 2047UI) + 3UI
                            i += 4
                        Else
                            matchLength = ReadPacked(source, i + 4, 4)
                            matchPos = ReadPacked(source, i + 8, 4)
                            i += 12
                        End If

                        CopyBytes(destination, o - CInt(matchPos), destination, o, CInt(matchLength))
                        o += CInt(matchLength)
                    Else
                        Dim b As Byte = CByte((u >> 16) And 255UI)
                        matchLength = (u >> 4) And 4095UI

                        If matchLength <> 0UI Then
                            i += 3
                        Else
                            matchLength = ReadPacked(source, i + 3, 4)
                            i += 7
                        End If

                        ' A Long counter keeps the loop bound from overflowing for 32-bit counts.
                        ' Writing past the destination is stopped only by array indexing.
                        For c As Long = 0 To CLng(matchLength) - 1
                            destination(o) = b
                            o += 1
                        Next
                    End If
                End If
            Else
                ' Copies four bytes even when fewer are literals. Only literalLength of them
                ' count, because o advances by that amount and later output overwrites the rest.
                ' The endFast exit keeps o + 3 inside the destination.
                CopyBytes(source, i, destination, o, 4)
                ' literalLength is the number of trailing zero control bits in the low four,
                ' capped at 4: low bits 0010 give 1, 0100 give 2, 1000 give 3, and 0000 give 4.
                ' Example for 0100: l = 4, then 2, then 1, which is odd, so the result is 2. Bit 0
                ' is always zero on this branch, so the outer test always passes.
                Dim l As Integer = CInt(flags And 15UI)
                Dim literalLength As Integer = 0

                If (l Mod 2) = 0 Then
                    l \= 2

                    If (l Mod 2) > 0 Then
                        literalLength = 1
                    Else
                        l \= 2
                        literalLength = If((l Mod 2) > 0, 2, If(l = 0, 4, 3))
                    End If
                End If

                o += literalLength
                i += literalLength
                ' Shifting by literalLength spends one control bit per literal byte, keeping flags
                ' aligned with the tokens that follow.
                flags >>= literalLength

                ' The end check happens only after literals. The tail loop below then takes over
                ' for the final bytes.
                If o >= endFast Then Exit Do
            End If
        Loop

        ' Every remaining byte is a literal but still spends one control bit. When the sentinel is
        ' reached, the 4-byte control word is skipped unread and flags is set to 0x80000000, so 31
        ' shifts pass before it equals 1 again.
        Do While o < endPos
            If flags = 1UI Then
                i += 4
                flags = &H80000000UI
            End If

            If 1 > destinationPos + destinationLength - o Then Exit Sub
            destination(o) = source(i)
            o += 1
            i += 1
            flags >>= 1
        Loop
    End Sub

    ''' <summary>
    ''' Returns the number of bytes written, or 0 for an empty or unrecognised header. In the
    ''' four-byte-magic form, a method field of 1 at pos + 16 selects LZ decoding from pos + 32, and
    ''' any other value copies the bytes stored there. In the short form, data starts after the flag
    ''' byte and two size fields.
    ''' </summary>
    Friend Shared Function Unpack(ByVal sourceData As Byte(), ByVal sourcePos As Integer, ByVal destinationData As Byte(), ByVal destinationPos As Integer) As Integer
        Dim packedSize As Integer = GetPackedSize(sourceData, sourcePos)
        Dim unpackedSize As Integer = GetUnpackedSize(sourceData, sourcePos)
        ' Returning here reads nothing further, so Decompress keeps an empty array.
        If unpackedSize = 0 Then Return 0

        If ReadPacked(sourceData, sourcePos, 4) = 961696590UI Then

            If ReadPacked(sourceData, sourcePos + 16, 4) <> 1UI Then
                CopyBytes(sourceData, sourcePos + 32, destinationData, destinationPos, unpackedSize)
            Else
                DecompressLz(sourceData, sourcePos + 32, packedSize, destinationData, destinationPos, unpackedSize)
            End If

            Return unpackedSize
        End If

        ' The short form is accepted only when the upper six bits of the flag byte are clear. f =
        ' 2 * s + 1 gives a data start of 3 with 1-byte sizes or 9 with 4-byte sizes, and bit 0
        ' selects LZ over a plain copy.
        If (sourceData(sourcePos) And 252) = 0 Then
            Dim s As Integer = If((sourceData(sourcePos) And 2) = 2, 4, 1)
            Dim f As Integer = (2 * s) + 1

            If (sourceData(sourcePos) And 1) = 1 Then
                DecompressLz(sourceData, sourcePos + f, packedSize, destinationData, destinationPos, unpackedSize)
            Else
                CopyBytes(sourceData, sourcePos + f, destinationData, destinationPos, unpackedSize)
            End If

            Return unpackedSize
        End If

        ' A first byte with any of its upper six bits set, and without the magic value, unpacks
        ' nothing.
        Return 0
    End Function
End Class
End Namespace
