Namespace Configuration
    Partial Friend NotInheritable Class AesCipher
        Partial Friend NotInheritable Class Crc32Table
            ' The number of precalculated crc32 values in a table
            Public Const TableSize As Integer = 256
            ' The officially defined CRC-32 polynomial.
            <CLSCompliant(False)>
            Public Const Polynomial As UInt32 = &HEDB88320UI

            ''' <summary>
            ''' Filled once by the shared constructor before any member of the class is first used.
            ''' </summary>
            Private Shared _table As UInt32() = New UInt32(TableSize - 1) {}
            Private Shared _crc As UInt32 = Polynomial
            Private Shared _initialized As Boolean

            ''' <summary>
            ''' The private constructor prevents instances, since every member is Shared.
            ''' </summary>
            Private Sub New()
            End Sub

            ' This static constructor calculates a lookup table. 
            Shared Sub New()
                ' Iterate index from 0 to 255 and
                ' populate the table with crc equivalents of all possible 
                ' sequences of 8 bit bytes starting from 0 
                Dim i As UInt16 = 0
                ' This is the reflected, least-significant-bit-first form of the table. For
                ' example, entry 128 shifts seven times without an XOR to reach 1, then the eighth
                ' step yields the polynomial itself, &HEDB88320.
                While i < TableSize
                    Dim crc As UInt32 = CUInt(i)
                    Dim j As Int32 = 8
                    While j > 0
                        ' check if the least significant bit (LSB) is set
                        If (crc And 1UI) = 1UI Then
                            ' if yes, right shift by 1 adding the crc polynomial to it
                            crc = (crc >> 1) Xor Polynomial
                        Else
                            ' if no, only do a 1 bit right shift
                            crc >>= 1
                        End If
                        j -= 1
                    End While
                    _table(i) = crc
                    ' i is a UInt16 so that it can reach 256 and end the loop; a Byte counter
                    ' would overflow on the step past 255.
                    i += 1US
                End While
            End Sub

            ''' <summary>
            ''' Sets the start value that every other CRC-32 generator uses, &HFFFFFFFF, before a
            ''' checksum is computed.
            ''' </summary>
            Public Shared Sub BuildTable()
                _crc = &HFFFFFFFFUI
                _initialized = True
            End Sub

            ''' <summary>
            ''' Returns the reflected CRC-32 of the text's UTF-16 bytes, most significant byte
            ''' first, from the current start value and with the final XOR of &HFFFFFFFF.
            ''' </summary>
            Public Shared Function ComputeChecksum(ByVal text As String) As Byte()
                Dim crc As UInt32 = CurrentCrc
                For Each value As Byte In System.Text.Encoding.Unicode.GetBytes(text)
                    crc = (crc >> 8) Xor _table(CInt((crc Xor value) And &HFFUI))
                Next
                crc = crc Xor &HFFFFFFFFUI
                Return New Byte() {CByte(crc >> 24), CByte((crc >> 16) And &HFFUI), CByte((crc >> 8) And &HFFUI), CByte(crc And &HFFUI)}
            End Function

            Public Shared Function IsInitialized() As Boolean
                Return _initialized
            End Function

            ' For every initial remainder - starting value - you may get 
            ' different CRC. The default value is what all other
            ' CRC generators are using.
            <CLSCompliant(False)>
            Public Shared ReadOnly Property CurrentCrc() As UInt32
                Get
                    Return _crc
                End Get
            End Property
        End Class
    End Class
End Namespace
