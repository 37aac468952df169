Public Module BinaryConversion

    ''' <summary>
    ''' Gives the code of Volt on a Min..Max scale of 2^Resolution codes, rounded to the nearest
    ''' whole number: 0 V on ±10 V at 16 bits is 32768.
    ''' </summary>
    Public Function VoltToBinary(ByVal Max As Single, ByVal Min As Single, ByVal Resolution As Short, ByVal Volt As Single) As Integer
        Return CInt((Volt - Min) / (Max - Min) * 2 ^ Resolution)
    End Function

End Module
