' Multi-precision helpers for AesCipher.BigNumber, whose digits are 32-bit words stored least
' significant first, so carries move to higher indexes. The multiply-accumulate routines add a
' product into an existing word array row by row. SquareInPlace squares into a caller-supplied
' scratch array and swaps the two arrays. The GCD and inverse routines run Euclid's algorithm on
' BigNumber values and switch to one-word arithmetic once a value fits in a single digit.
Namespace Configuration
    Partial Friend NotInheritable Class AesCipher
        Partial Private NotInheritable Class BigMath

            ''' <summary>
            ''' Adds x times y into dest at destOffset, one row per word of x, with row i shifted i
            ''' words up. The 64-bit carry cannot overflow, since (2^32−1)^2 + 2×(2^32−1) = 2^64−1.
            ''' Example: x = {2}, y = {&amp;H80000000} and a zeroed dest give dest(0) = 0 and
            ''' dest(1) = 1.
            ''' </summary>
            Public Shared Sub MultiplyAccumulate(x As UInt32(), xOffset As UInt32, xLength As UInt32, y As UInt32(), yOffset As UInt32, yLength As UInt32, dest As UInt32(), destOffset As UInt32)
                Dim xIndex As Integer = CInt(xOffset)
                Dim xEnd As Integer = CInt(xOffset + xLength)
                Dim yStart As Integer = CInt(yOffset)
                Dim yEnd As Integer = CInt(yOffset + yLength)
                Dim destStart As Integer = CInt(destOffset)
                While xIndex < xEnd
                    If x(xIndex) <> 0UI Then
                        Dim carry As UInt64 = 0UL
                        Dim destIndex As Integer = destStart
                        Dim yIndex As Integer = yStart

                        While yIndex < yEnd
                            carry += CULng(x(xIndex)) * CULng(y(yIndex)) + dest(destIndex)

                            dest(destIndex) = CUInt(carry And &HFFFFFFFFUL)
                            carry >>= 32

                            yIndex += 1
                            destIndex += 1
                        End While

                        ' The final carry is stored rather than added, which is right while that
                        ' word is still zero, as in a product built in a zeroed array. dest needs
                        ' room at destStart + yLength.
                        If carry <> 0UL Then
                            dest(destIndex) = CUInt(carry)
                        End If
                    End If

                    xIndex += 1
                    destStart += 1
                End While
            End Sub

            ''' <summary>
            ''' Same row-by-row multiply-add, but each write is bounded by the window m[mStart,
            ''' mStart + mLen). Words and final carries that would land at or past mEnd are dropped,
            ''' so the result is truncated to mLen words.
            ''' </summary>
            Public Shared Sub MultiplyAccumulateRange(a As UInt32(), aStart As Int32, aLen As Int32, b As UInt32(), bStart As Int32, bLen As Int32, m As UInt32(), mStart As Int32, mLen As Int32)
                Dim ax As Integer = aStart
                Dim aEnd As Integer = aStart + aLen
                Dim bx As Integer = bStart
                Dim bEnd As Integer = bStart + bLen
                Dim mx As Integer = mStart
                Dim mEnd As Integer = mStart + mLen
                While ax < aEnd
                    If a(ax) <> 0UI Then
                        Dim n As UInt64 = 0UL
                        Dim mIndex As Integer = mx
                        Dim bIndex As Integer = bx

                        While bIndex < bEnd AndAlso mIndex < mEnd
                            n += CULng(a(ax)) * CULng(b(bIndex)) + m(mIndex)

                            m(mIndex) = CUInt(n And &HFFFFFFFFUL)
                            n >>= 32

                            bIndex += 1
                            mIndex += 1
                        End While

                        If n <> 0UL AndAlso mIndex < mEnd Then
                            m(mIndex) = CUInt(n)
                        End If
                    End If

                    ax += 1
                    mx += 1
                End While
            End Sub

            ''' <summary>
            ''' Afterwards x.Data is the caller's former zz array, now holding the square, and zz
            ''' holds x's former digits as scratch for a later call. zz needs at least 2 × x.Length
            ''' words.
            ''' </summary>
            Public Shared Sub SquareInPlace(x As AesCipher.BigNumber, ByRef zz As UInt32())
                Dim t As UInt32() = zz
                zz = x.Data
                Dim y As UInt32() = x.Data
                Dim max As UInt32 = x.Length
                x.Data = t

                Dim zzEnd As Integer = t.Length

                Dim mc As Integer
                mc = 0
                While mc < zzEnd
                    t(mc) = 0UI
                    mc += 1
                End While

                Dim pc As Integer = 0
                mc = 0

                Dim i As UInt32 = 0UI

                ' Each cross product y(i)×y(j) with j > i is added once, at index i + j; the
                ' one-bit shift below doubles these terms.
                While i < max
                    If y(pc) <> 0UI Then
                        Dim n As UInt64 = 0UL

                        Dim digit As UInt32 = y(pc)
                        Dim pi As Integer = pc + 1
                        Dim zi As Integer = mc + CInt(2UI * i) + 1

                        Dim j As UInt32 = i + 1UI
                        While j < max
                            n += CULng(digit) * CULng(y(pi)) + t(zi)
                            t(zi) = CUInt(n And &HFFFFFFFFUL)
                            n >>= 32

                            j += 1UI
                            zi += 1
                            pi += 1
                        End While

                        If n <> 0UL Then
                            t(zi) = CUInt(n)
                        End If
                    End If

                    i += 1UI
                    pc += 1
                End While

                mc = 0
                Dim c As UInt32 = 0UI

                While mc < zzEnd
                    Dim tuv As UInt32 = t(mc)
                    t(mc) = (tuv << 1) Or c

                    c = tuv >> 31
                    mc += 1
                End While

                If c <> 0UI Then
                    t(mc) = c
                End If

                pc = 0
                mc = 0
                Dim xe As Integer = CInt(max)
                ' Adds y(i)^2 at index 2i and its high word into 2i + 1; a wrap there (a sum below
                ' n) ripples +1 upward. Example: {1, 1} gives a cross term 1 at index 1, doubled
                ' to 2, then {1, 2, 1, 0}.
                While pc < xe
                    Dim n As UInt64 = CULng(y(pc)) * CULng(y(pc)) + t(mc)

                    t(mc) = CUInt(n And &HFFFFFFFFUL)
                    n >>= 32
                    mc += 1

                    t(mc) = CUInt((CULng(t(mc)) + n) And &HFFFFFFFFUL)

                    If t(mc) < CUInt(n) Then
                        ' add carry, handles reaching max value
                        Dim k As Integer = mc + 1
                        t(k) = CUInt((CULng(t(k)) + 1UL) And &HFFFFFFFFUL)

                        While t(k) = 0UI
                            k += 1
                            t(k) = CUInt((CULng(t(k)) + 1UL) And &HFFFFFFFFUL)
                        End While
                    End If
                    pc += 1
                    mc += 1
                End While

                ' Leading zero words are trimmed but one word is kept, so {1, 2, 1, 0} ends with
                ' Length 3.
                x.Length <<= 1
                While t(CInt(x.Length - 1UI)) = 0UI AndAlso x.Length > 1UI
                    x.Length -= 1UI
                End While
            End Sub

            ''' <summary>
            ''' Example with one-word inputs 12 and 18: p = 12, q = 6, one shared factor of 2 leaves
            ''' q = 3, p = 6, k = 1. Then p becomes 3 and q becomes 0, so 3 &lt;&lt; 1 = 6 is
            ''' returned. If a is zero, b is returned.
            ''' </summary>
            Public Shared Function GreatestCommonDivisor(a As AesCipher.BigNumber, b As AesCipher.BigNumber) As AesCipher.BigNumber
                Dim x As AesCipher.BigNumber = a
                Dim y As AesCipher.BigNumber = b

                Dim g As AesCipher.BigNumber = y

                While x.Length > 1UI
                    g = x
                    x = y Mod x
                    y = g
                End While

                If x = 0UI Then Return g

                Dim p As UInt32 = x.Data(0)
                Dim q As UInt32 = y Mod p
                Dim k As Int32 = 0

                While ((q Or p) And 1UI) = 0UI
                    q >>= 1
                    p >>= 1
                    k += 1
                End While

                While q <> 0UI
                    While (q And 1UI) = 0UI
                        q >>= 1
                    End While

                    While (p And 1UI) = 0UI
                        p >>= 1
                    End While

                    ' Both values are odd here, so their difference is even and halving it drops
                    ' no common factor.
                    If q >= p Then
                        q = (q - p) >> 1
                    Else
                        p = (p - q) >> 1
                    End If
                End While

                Return CType(p << k, AesCipher.BigNumber)
            End Function

            ''' <summary>
            ''' Extended Euclid on words, with y and z holding the magnitudes of coefficients of
            ''' alternating sign. An inverse found when x reaches 1 is z; one found when t reaches 1
            ''' is m − y. The result is 0 when b mod m is 0 or the GCD exceeds 1. Example b = 3, m =
            ''' 7: y = 2 and t = 1, so the result is 5, and 15 ≡ 1.
            ''' </summary>
            Public Shared Function ModInverseSmall(b As AesCipher.BigNumber, m As UInt32) As UInt32
                Dim t As UInt32 = m
                Dim x As UInt32 = b Mod m
                Dim y As UInt32 = 0UI
                Dim z As UInt32 = 1UI

                While x <> 0UI
                    If x = 1UI Then Return z
                    y += (t \ x) * z
                    t = t Mod x
                    If t = 0UI Then Exit While
                    If t = 1UI Then Return m - y
                    z += (x \ t) * y
                    x = x Mod t
                End While

                Return 0UI
            End Function

            ''' <summary>
            ''' Uses the recurrence p(i) = p(i−2) − p(i−1) × q(i−2) through the ModularMultiplier
            ''' built from m. qs and rs hold the last two quotients and remainders. Because the p
            ''' update lags the division by two steps, it starts on the third pass and is applied
            ''' once more after the loop.
            ''' </summary>
            Public Shared Function ModInverse(b As AesCipher.BigNumber, m As AesCipher.BigNumber) As AesCipher.BigNumber
                If m.Length = 1UI Then
                    Return CType(ModInverseSmall(b, m.Data(0)), AesCipher.BigNumber)
                End If

                Dim ps As BigNumber() = New BigNumber(1) {}
                ps(0) = CType(0, BigNumber)
                ps(1) = CType(1, BigNumber)
                Dim qs As BigNumber() = New BigNumber(1) {}
                Dim rs As BigNumber() = New BigNumber(1) {}
                rs(0) = CType(0, BigNumber)
                rs(1) = CType(0, BigNumber)
                Dim sign As Int32 = 0
                Dim x As AesCipher.BigNumber = m
                Dim y As AesCipher.BigNumber = b
                Dim bm As AesCipher.ModularMultiplier = New AesCipher.ModularMultiplier(m)

                While y <> 0UI
                    If sign > 1 Then
                        Dim pval As BigNumber = bm.Subtract(ps(0), ps(1) * qs(0))
                        ps(0) = ps(1)
                        ps(1) = pval
                    End If
                    Dim q As BigNumber() = DivideWithRemainder(x, y)
                    qs(0) = qs(1)
                    qs(1) = q(0)
                    rs(0) = rs(1)
                    rs(1) = q(1)
                    x = y
                    y = q(1)
                    sign += 1
                End While

                ' rs(0) is the last nonzero remainder, which is the GCD of m and b. Example m = 7,
                ' b = 3: the quotients are 2 then 3, rs(0) = 1, and the result is Subtract(0, 1 ×
                ' 2).
                If rs(0) <> 1UI Then
                    Throw New ArithmeticException(Strings.GetString(17440))
                End If
                Return bm.Subtract(ps(0), ps(1) * qs(0))
            End Function

        End Class
    End Class
End Namespace
