' Stand-in for PSC.Framework.Util.NumberUtils (outside framework): number tests, rounding and conversions.
Imports System.Globalization

Namespace Util

    Public Class NumberUtils

        ''' <summary>True when value is a number (sign, digits, decimal point and group separators allowed).</summary>
        Public Shared Function IsNumeric(value As String) As Boolean
            Dim result As Decimal
            Return Decimal.TryParse(value, NumberStyles.Number, CultureInfo.InvariantCulture, result)
        End Function

        ''' <summary>Cuts value off after digits decimals (toward zero).</summary>
        Public Shared Function RoundDown(value As Double, digits As Integer) As Double
            Dim scale As Double = Math.Pow(10, digits)
            Return Math.Truncate(value * scale) / scale
        End Function

        ''' <summary>Rounds to digits decimals as JIS Z 8401 does (a tie goes to the even digit).</summary>
        Public Shared Function RoundJis(value As Double, digits As Integer) As Double
            Return Math.Round(value, digits, MidpointRounding.ToEven)
        End Function

        ''' <summary>The binary digits of value (240 gives "11110000").</summary>
        Public Shared Function IntegerToBinString(value As Integer) As String
            Return Convert.ToString(value, 2)
        End Function

        ''' <summary>Parses a hexadecimal string ("FF", "0xFF").</summary>
        Public Shared Function HexStringToInteger(value As String) As Integer
            Return Convert.ToInt32(value.Trim(), 16)
        End Function

    End Class

End Namespace
