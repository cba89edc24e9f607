Namespace Localization

    Friend Class StringResources

        Friend Shared EncodedData() As Byte
        Friend Shared StringCache() As String

        Private Shared Function LoadString(ByVal index As Integer, ByVal offset As Integer, ByVal length As Integer) As String
            Dim s As String = System.Text.Encoding.UTF8.GetString(EncodedData, offset, length)
            StringCache(index) = s
            Return s
        End Function

        Public Shared Function SpareText00() As String
            Return If(StringCache(0), LoadString(0, 0, 1))
        End Function

        Public Shared Function ResultOk() As String
            Return If(StringCache(1), LoadString(1, 1, 7))
        End Function

        Public Shared Function EntryMarker() As String
            Return If(StringCache(2), LoadString(2, 8, 1))
        End Function

        Public Shared Function InitialKey() As String
            Return If(StringCache(3), LoadString(3, 9, 0))
        End Function

        Public Shared Function SpareText04() As String
            Return If(StringCache(4), LoadString(4, 9, 1))
        End Function

        Public Shared Function SpareText05() As String
            Return If(StringCache(5), LoadString(5, 10, 10))
        End Function

        Public Shared Function EmptyText() As String
            Return If(StringCache(6), LoadString(6, 20, 3))
        End Function

        Public Shared Function KeySeparator() As String
            Return If(StringCache(7), LoadString(7, 23, 1))
        End Function

        Public Shared Function SpareText08() As String
            Return If(StringCache(8), LoadString(8, 24, 3))
        End Function

        Public Shared Function SpareText09() As String
            Return If(StringCache(9), LoadString(9, 27, 19))
        End Function

        Public Shared Function SpareText10() As String
            Return If(StringCache(10), LoadString(10, 46, 43))
        End Function

        Public Shared Function SpareText11() As String
            Return If(StringCache(11), LoadString(11, 89, 9))
        End Function

        Public Shared Function SpareText12() As String
            Return If(StringCache(12), LoadString(12, 98, 10))
        End Function

        Public Shared Function GetMemberName() As String
            Return If(StringCache(13), LoadString(13, 108, 6))
        End Function

        Public Shared Function SpareText14() As String
            Return If(StringCache(14), LoadString(14, 114, 45))
        End Function

        Public Shared Function UrlPrefix() As String
            Return If(StringCache(15), LoadString(15, 159, 6))
        End Function

        Public Shared Function SpareText16() As String
            Return If(StringCache(16), LoadString(16, 165, 7))
        End Function

        Public Shared Function SpareText17() As String
            Return If(StringCache(17), LoadString(17, 172, 42))
        End Function

        Public Shared Function SpareText18() As String
            Return If(StringCache(18), LoadString(18, 214, 52))
        End Function

        Public Shared Function SpareText19() As String
            Return If(StringCache(19), LoadString(19, 266, 42))
        End Function

        Public Shared Function SpareText20() As String
            Return If(StringCache(20), LoadString(20, 308, 4))
        End Function

        Public Shared Function SpareText21() As String
            Return If(StringCache(21), LoadString(21, 312, 7))
        End Function

        Public Shared Function SpareText22() As String
            Return If(StringCache(22), LoadString(22, 319, 45))
        End Function

        Public Shared Function SpareText23() As String
            Return If(StringCache(23), LoadString(23, 364, 64))
        End Function

        Public Shared Function SpareText24() As String
            Return If(StringCache(24), LoadString(24, 428, 11))
        End Function

        Public Shared Function SpareText25() As String
            Return If(StringCache(25), LoadString(25, 439, 32))
        End Function

        Public Shared Function SpareText26() As String
            Return If(StringCache(26), LoadString(26, 471, 96))
        End Function

        Public Shared Function SpareText27() As String
            Return If(StringCache(27), LoadString(27, 567, 85))
        End Function

        Public Shared Function SpareText28() As String
            Return If(StringCache(28), LoadString(28, 652, 45))
        End Function

        Public Shared Function SpareText29() As String
            Return If(StringCache(29), LoadString(29, 697, 43))
        End Function

        Public Shared Function SpareText30() As String
            Return If(StringCache(30), LoadString(30, 740, 9))
        End Function

        Public Shared Function SpareText31() As String
            Return If(StringCache(31), LoadString(31, 749, 35))
        End Function

        Public Shared Function SpareText32() As String
            Return If(StringCache(32), LoadString(32, 784, 23))
        End Function

        Public Shared Function SpareText33() As String
            Return If(StringCache(33), LoadString(33, 807, 33))
        End Function

        Public Shared Function SpareText34() As String
            Return If(StringCache(34), LoadString(34, 840, 9))
        End Function

        Public Shared Function SpareText35() As String
            Return If(StringCache(35), LoadString(35, 849, 10))
        End Function

        Public Shared Function StatusReady() As String
            Return If(StringCache(36), LoadString(36, 859, 6))
        End Function

        Public Shared Function StatusChecking() As String
            Return If(StringCache(37), LoadString(37, 865, 20))
        End Function

        Public Shared Function ResultSuffix() As String
            Return If(StringCache(38), LoadString(38, 885, 39))
        End Function

        Public Shared Function ErrorPrefix() As String
            Return If(StringCache(39), LoadString(39, 924, 8))
        End Function

        Public Shared Function RequestBase() As String
            Return If(StringCache(40), LoadString(40, 932, 49))
        End Function

        Public Shared Function ScriptFilePattern() As String
            Return If(StringCache(41), LoadString(41, 981, 3))
        End Function

        Public Shared Function ApplyingProgressPrefix() As String
            Return If(StringCache(42), LoadString(42, 984, 20))
        End Function

        Public Shared Function ProgressSeparator() As String
            Return If(StringCache(43), LoadString(43, 1004, 1))
        End Function

        Public Shared Function PathSeparator() As String
            Return If(StringCache(44), LoadString(44, 1005, 1))
        End Function

        Public Shared Function ContentFilePattern() As String
            Return If(StringCache(45), LoadString(45, 1006, 4))
        End Function

        Public Shared Function ReadingProgressPrefix() As String
            Return If(StringCache(46), LoadString(46, 1010, 18))
        End Function

        Public Shared Function ReplaceTarget() As String
            Return If(StringCache(47), LoadString(47, 1028, 3))
        End Function

        Public Shared Function ReplacementText() As String
            Return If(StringCache(48), LoadString(48, 1031, 4))
        End Function

        Public Shared Function StatusDone() As String
            Return If(StringCache(49), LoadString(49, 1035, 5))
        End Function

        Public Shared Function ArchivePattern() As String
            Return If(StringCache(50), LoadString(50, 1040, 5))
        End Function

        Public Shared Function SeparatorChar() As String
            Return If(StringCache(51), LoadString(51, 1045, 1))
        End Function

        Public Shared Function RequestPrefix() As String
            Return If(StringCache(52), LoadString(52, 1046, 49))
        End Function

        Public Shared Function ParameterSeparator() As String
            Return If(StringCache(53), LoadString(53, 1095, 10))
        End Function

        Shared Sub New()
            StringCache = New String(53) {}
            EncodedData = New Byte() {135, 248, 221, 202, 205, 202, 223, 222, 222, 131, 144, 145, 150, 151, 137, 149, 138, 150, 136, 137, 240, 144, 253, 151, 235, 214, 195, 242, 218, 216, 193, 209, 205, 234, 252, 236, 174, 195, 229, 238, 231, 237, 243, 232, 232, 224, 236, 241, 238, 235, 235, 163, 177, 176, 255, 232, 255, 230, 252, 228, 229, 240, 245, 225, 143, 197, 139, 134, 131, 192, 156, 133, 146, 204, 144, 130, 147, 148, 150, 134, 146, 158, 155, 146, 208, 143, 148, 141, 205, 134, 131, 148, 132, 153, 149, 152, 175, 246, 238, 185, 175, 188, 191, 186, 173, 177, 164, 252, 133, 181, 161, 164, 174, 190, 176, 173, 170, 175, 175, 231, 253, 252, 179, 164, 187, 162, 184, 160, 89, 76, 73, 93, 75, 1, 79, 66, 79, 12, 80, 73, 86, 8, 84, 70, 93, 94, 76, 76, 77, 90, 78, 81, 91, 80, 30, 65, 94, 71, 11, 77, 105, 100, 108, 108, 51, 41, 116, 120, 113, 102, 114, 60, 110, 115, 112, 117, 105, 33, 55, 54, 125, 106, 113, 104, 126, 102, 99, 118, 119, 99, 113, 59, 9, 4, 5, 70, 30, 7, 28, 66, 18, 0, 18, 4, 7, 3, 5, 21, 10, 85, 8, 17, 14, 64, 20, 9, 6, 3, 3, 75, 89, 88, 23, 0, 39, 62, 36, 60, 61, 40, 45, 57, 39, 109, 35, 46, 43, 104, 52, 45, 42, 116, 40, 58, 44, 58, 61, 57, 55, 61, 36, 52, 36, 39, 38, 60, 217, 206, 196, 192, 205, 129, 220, 197, 210, 156, 200, 213, 210, 215, 215, 159, 149, 148, 219, 204, 211, 202, 208, 200, 193, 212, 209, 197, 211, 153, 215, 218, 231, 164, 248, 225, 254, 160, 252, 238, 241, 230, 244, 239, 233, 227, 225, 171, 234, 243, 232, 166, 230, 246, 248, 160, 180, 235, 254, 254, 242, 242, 169, 253, 158, 159, 152, 154, 212, 192, 195, 142, 151, 142, 149, 141, 147, 148, 131, 132, 142, 158, 214, 154, 145, 146, 211, 141, 154, 131, 223, 129, 149, 132, 145, 129, 175, 165, 188, 167, 161, 171, 169, 227, 178, 171, 176, 254, 146, 175, 173, 182, 250, 171, 170, 182, 186, 170, 191, 169, 242, 183, 191, 180, 165, 247, 186, 186, 94, 11, 71, 79, 72, 74, 94, 13, 67, 3, 84, 83, 79, 70, 72, 5, 78, 83, 74, 86, 75, 88, 84, 29, 70, 91, 89, 66, 22, 91, 93, 86, 111, 101, 123, 108, 46, 124, 105, 127, 116, 106, 99, 100, 69, 114, 105, 112, 118, 110, 107, 94, 127, 107, 121, 73, 122, 122, 99, 49, 102, 101, 123, 113, 31, 8, 28, 73, 7, 28, 76, 12, 14, 17, 5, 0, 2, 30, 68, 12, 20, 91, 12, 11, 23, 30, 16, 60, 82, 5, 17, 29, 31, 19, 84, 25, 35, 40, 45, 39, 61, 42, 108, 44, 46, 49, 37, 32, 34, 62, 100, 32, 34, 50, 43, 45, 126, 112, 124, 56, 42, 58, 35, 37, 51, 51, 116, 51, 197, 217, 136, 221, 198, 198, 223, 141, 195, 192, 195, 206, 211, 201, 208, 133, 219, 213, 220, 153, 223, 159, 200, 207, 219, 210, 220, 145, 218, 222, 215, 208, 228, 248, 237, 169, 237, 238, 226, 227, 237, 247, 160, 227, 227, 167, 229, 230, 238, 242, 238, 248, 234, 250, 248, 220, 178, 231, 226, 248, 247, 251, 180, 249, 131, 136, 141, 135, 157, 138, 204, 139, 141, 145, 192, 149, 142, 142, 151, 197, 155, 139, 136, 149, 151, 156, 157, 137, 155, 156, 158, 209, 151, 153, 144, 213, 191, 184, 173, 187, 238, 184, 173, 190, 226, 162, 172, 179, 163, 166, 160, 188, 250, 178, 171, 170, 171, 186, 184, 241, 242, 178, 190, 181, 246, 191, 181, 166, 10, 69, 71, 94, 14, 74, 84, 93, 75, 81, 69, 69, 127, 72, 81, 87, 26, 79, 74, 80, 95, 83, 28, 85, 83, 64, 16, 83, 83, 82, 90, 21, 107, 104, 124, 96, 120, 110, 120, 104, 102, 35, 111, 111, 38, 115, 108, 108, 105, 59, 117, 120, 125, 119, 117, 115, 119, 123, 100, 101, 102, 100, 46, 58, 69, 8, 29, 4, 27, 3, 25, 30, 5, 2, 20, 4, 72, 4, 11, 8, 85, 11, 16, 9, 81, 15, 31, 28, 22, 23, 4, 3, 31, 22, 24, 91, 58, 35, 56, 118, 54, 46, 60, 61, 33, 44, 36, 36, 123, 97, 60, 32, 34, 43, 49, 43, 59, 44, 97, 109, 98, 99, 96, 124, 102, 103, 121, 101, 154, 141, 208, 221, 220, 198, 205, 193, 199, 219, 208, 200, 212, 194, 215, 152, 156, 195, 214, 214, 202, 218, 207, 128, 243, 195, 192, 151, 206, 195, 198, 220, 235, 231, 230, 230, 234, 234, 177, 218, 235, 237, 179, 179, 217, 201, 225, 241, 237, 244, 234, 242, 223, 251, 253, 237, 230, 246, 226, 210, 249, 249, 242, 252, 141, 158, 154, 136, 154, 134, 131, 131, 171, 179, 165, 143, 135, 133, 136, 128, 158, 182, 153, 154, 191, 155, 152, 143, 151, 128, 131, 183, 151, 158, 152, 144, 174, 136, 167, 167, 186, 174, 175, 185, 171, 173, 167, 225, 181, 162, 182, 179, 191, 169, 246, 247, 240, 210, 214, 156, 188, 243, 191, 191, 186, 190, 186, 176, 10, 93, 77, 91, 93, 70, 67, 67, 2, 64, 79, 84, 74, 67, 4, 75, 85, 79, 24, 91, 91, 31, 90, 82, 71, 93, 84, 31, 112, 86, 93, 89, 111, 111, 5, 3, 102, 123, 120, 125, 113, 57, 47, 46, 101, 114, 105, 112, 118, 110, 107, 126, 127, 107, 121, 51, 113, 124, 125, 62, 102, 127, 100, 58, 16, 7, 29, 54, 30, 12, 11, 8, 22, 2, 16, 17, 15, 9, 2, 10, 84, 11, 16, 9, 65, 85, 82, 87, 54, 28, 7, 31, 26, 24, 21, 17, 35, 37, 47, 105, 30, 46, 47, 38, 35, 36, 37, 97, 105, 27, 110, 107, 57, 46, 27, 54, 51, 61, 53, 51, 59, 61, 55, 113, 6, 54, 55, 62, 203, 204, 205, 137, 128, 204, 217, 131, 214, 206, 208, 229, 201, 201, 193, 132, 144, 149, 204, 212, 206, 145, 212, 201, 198, 195, 195, 139, 153, 152, 215, 192, 231, 254, 228, 252, 253, 232, 237, 249, 231, 173, 227, 238, 235, 168, 244, 237, 234, 180, 226, 245, 235, 192, 236, 254, 245, 246, 228, 240, 230, 231, 240, 244, 158, 138, 198, 153, 134, 159, 211, 203, 154, 149, 133, 147, 149, 142, 139, 139, 199}
            For i As Integer = 0 To EncodedData.Length - 1
                EncodedData(i) = CByte((EncodedData(i) Xor i Xor 170) And &HFF)
            Next
        End Sub

    End Class

End Namespace
