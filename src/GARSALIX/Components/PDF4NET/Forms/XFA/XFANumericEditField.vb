' Holds a numeric XFA field value as whichever boxed numeric type was last assigned, and converts
' it to the requested type on each read. Writes from FloatValue, IntValue, DecimalValue and the
' canonical-text parser all go through SetInternalValue. SetInternalValue rejects non-numbers,
' skips read-only or protected fields, and then calls UpdateXmlNode and SynchronizeAcroFormField.
' GetCanonicalValue picks its invariant text form from the stored type. GetFormattedValue turns an
' XFA numeric picture into a .NET custom format and applies it under the field's locale.
Imports System.Globalization

Namespace GARSALIX.Components.PDF4NET.Forms.XFA
	''' <summary>
	''' Represents an XFA numeric edit field.
	''' </summary>
	<System.Runtime.InteropServices.ComVisible(True)> _
	Public Class XFANumericEditField
		Inherits XFAField

		''' <summary>
		''' Float is the starting content type for a new numeric field.
		''' </summary>
		Friend Sub New()
			Me.contentValueType = XFAContentType.Float
			' An empty picture makes GetFormattedValue fall back to its default pattern
			' ###0.######.
			Me.picture = ""
		End Sub


        ''' <summary>
		''' Gets or sets the associated value as float.
		''' </summary>
		Public Property FloatValue() As Double
			Get
                ' An unset value reads as 0, so through this property an empty field looks the
                ' same as zero.
                If Me.internalValue Is Nothing Then
                    Return 0
                End If

                ' Each numeric box is unboxed with its own type and widened to Double. Decimal and
                ' large UInt64 values keep only about 15 to 17 significant digits here.
                If TypeOf Me.internalValue Is Byte Then
                    Return CByte(internalValue)
                End If

                If TypeOf Me.internalValue Is Decimal Then
                    Return CDec(internalValue)
                End If

                If TypeOf Me.internalValue Is Double Then
                    Return CDbl(internalValue)
                End If

                If TypeOf Me.internalValue Is Single Then
                    Return CSng(internalValue)
                End If

                If TypeOf Me.internalValue Is Int32 Then
                    Return CInt(internalValue)
                End If

                If TypeOf Me.internalValue Is Int64 Then
                    Return CLng(internalValue)
                End If

                If TypeOf Me.internalValue Is SByte Then
                    Return CSByte(internalValue)
                End If

                If TypeOf Me.internalValue Is Short Then
                    Return CShort(internalValue)
                End If

                If TypeOf Me.internalValue Is UInt32 Then
                    Return CUInt(internalValue)
                End If

                If TypeOf Me.internalValue Is UInt16 Then
                    Return CUShort(internalValue)
                End If

                If TypeOf Me.internalValue Is UInt64 Then
                    Return CULng(internalValue)
                End If

                If TypeOf Me.internalValue Is Short Then
                    Return DirectCast(internalValue, Short)
                ElseIf TypeOf Me.internalValue Is Int32 Then
                    Return DirectCast(internalValue, Int32)
                ElseIf TypeOf Me.internalValue Is Int64 Then
                    Return DirectCast(internalValue, Int64)
                ElseIf TypeOf Me.internalValue Is Single Then
                    Return DirectCast(internalValue, Single)
                ElseIf TypeOf Me.internalValue Is Double Then
                    Return DirectCast(internalValue, Double)
                ElseIf TypeOf Me.internalValue Is Byte Then
                    Return DirectCast(internalValue, Byte)
                ElseIf TypeOf Me.internalValue Is Decimal Then
                    Return DirectCast(internalValue, Decimal)
                ElseIf TypeOf Me.internalValue Is SByte Then
                    Return DirectCast(internalValue, SByte)
                ElseIf TypeOf Me.internalValue Is UInt16 Then
                    Return DirectCast(internalValue, UInt16)
                ElseIf TypeOf Me.internalValue Is UInt32 Then
                    Return DirectCast(internalValue, UInt32)
                ElseIf TypeOf Me.internalValue Is UInt64 Then
                    Return DirectCast(internalValue, System.UInt64)
                Else
                    Return 0
                End If
			End Get
			Set(ByVal Value As Double)
				' The value is stored as a Double, so GetCanonicalValue will use its floating
				' branch whatever the declared value type is.
				SetInternalValue(Value)
			End Set
		End Property

		''' <summary>
		''' Gets or sets the associated value as int.
		''' </summary>
		Public Property IntValue() As Integer
			Get
                ' As with FloatValue, an unset value reads as 0.
                If Me.internalValue Is Nothing Then
                    Return 0
                End If

                If TypeOf Me.internalValue Is Byte Then
                    Return CByte(Me.internalValue)
                End If

                If TypeOf Me.internalValue Is Decimal Then
                    ' A Decimal is narrowed to Integer by rounding to nearest with ties to even,
                    ' while the Double and Single branches below truncate toward zero with Fix. So
                    ' a stored 2.7D reads as 3, but a stored Double 2.7 reads as 2 and -2.7 reads
                    ' as -2.
                    Return CDec(internalValue)
                End If

                If TypeOf Me.internalValue Is Double Then
                    Return CInt(Fix(CDbl(internalValue)))
                End If

                If TypeOf Me.internalValue Is Single Then
                    Return CInt(Fix(CSng(internalValue)))
                End If

                If TypeOf Me.internalValue Is Int32 Then
                    Return CInt(internalValue)
                End If

                If TypeOf Me.internalValue Is Int64 Then
                    Return CLng(internalValue)
                End If

                If TypeOf Me.internalValue Is SByte Then
                    Return CSByte(internalValue)
                End If

                If TypeOf Me.internalValue Is Short Then
                    Return CShort(internalValue)
                End If

                If TypeOf Me.internalValue Is UInt32 Then
                    Return CUInt(internalValue)
                End If

                If TypeOf Me.internalValue Is UInt16 Then
                    Return CUShort(internalValue)
                End If

                If TypeOf Me.internalValue Is UInt64 Then
                    Return CULng(internalValue)
                End If

                If TypeOf Me.internalValue Is Short Then
                    Return DirectCast(internalValue, Short)
                ElseIf TypeOf Me.internalValue Is Int32 Then
                    Return DirectCast(internalValue, Int32)
                ElseIf TypeOf Me.internalValue Is Int64 Then
                    Return DirectCast(internalValue, Int64)
                ElseIf TypeOf Me.internalValue Is Single Then
                    Return DirectCast(internalValue, Single)
                ElseIf TypeOf Me.internalValue Is Double Then
                    Return DirectCast(internalValue, Double)
                ElseIf TypeOf Me.internalValue Is Byte Then
                    Return DirectCast(internalValue, Byte)
                ElseIf TypeOf Me.internalValue Is Decimal Then
                    Return DirectCast(internalValue, Decimal)
                ElseIf TypeOf Me.internalValue Is SByte Then
                    Return DirectCast(internalValue, SByte)
                ElseIf TypeOf Me.internalValue Is UInt16 Then
                    Return DirectCast(internalValue, UInt16)
                ElseIf TypeOf Me.internalValue Is UInt32 Then
                    Return DirectCast(internalValue, UInt32)
                ElseIf TypeOf Me.internalValue Is UInt64 Then
                    Return DirectCast(internalValue, System.UInt64)
                Else
                    Return 0
                End If
			End Get
			Set(ByVal Value As Integer)
				' The value is stored as an Integer, so GetCanonicalValue later prints it with no
				' decimal point.
				SetInternalValue(Value)
			End Set
		End Property


        ''' <summary>
		''' Gets or sets the associated value as decimal.
		''' </summary>
		Public Property DecimalValue() As Decimal
			Get
                ' Each branch unboxes to the stored type and converts exactly to Decimal, except
                ' Double and Single. For those, NaN, infinities or magnitudes beyond the Decimal
                ' range raise OverflowException.
                If Me.internalValue Is Nothing Then
                    Return CDec(0)
                End If

                If TypeOf Me.internalValue Is Byte Then
                    Return CType(CByte(Me.internalValue), Decimal)
                End If

                If TypeOf Me.internalValue Is Decimal Then
                    Return CType(CDec(Me.internalValue), Decimal)
                End If

                If TypeOf Me.internalValue Is Double Then
                    Return CType(CDbl(internalValue), Decimal)
                End If

                If TypeOf Me.internalValue Is Single Then
                    Return CType(CSng(internalValue), Decimal)
                End If

                If TypeOf Me.internalValue Is Int32 Then
                    Return CType(CInt(internalValue), Decimal)
                End If

                If TypeOf Me.internalValue Is Int64 Then
                    Return CType(CLng(internalValue), Decimal)
                End If

                If TypeOf Me.internalValue Is SByte Then
                    Return CType(CSByte(internalValue), Decimal)
                End If

                If TypeOf Me.internalValue Is Short Then
                    Return CType(CShort(internalValue), Decimal)
                End If

                If TypeOf Me.internalValue Is UInt32 Then
                    Return CType(CUInt(internalValue), Decimal)
                End If

                If TypeOf Me.internalValue Is UInt16 Then
                    Return CType(CUShort(internalValue), Decimal)
                End If

                If TypeOf Me.internalValue Is UInt64 Then
                    Return CType(CULng(internalValue), Decimal)
                End If

                If TypeOf Me.internalValue Is Short Then
                    Return CType(DirectCast(internalValue, Short), Decimal)
                ElseIf TypeOf Me.internalValue Is Int32 Then
                    Return CType(DirectCast(internalValue, Int32), Decimal)
                ElseIf TypeOf Me.internalValue Is Int64 Then
                    Return CType(DirectCast(internalValue, Int64), Decimal)
                ElseIf TypeOf Me.internalValue Is Single Then
                    Return CType(DirectCast(internalValue, Single), Decimal)
                ElseIf TypeOf Me.internalValue Is Double Then
                    Return CType(DirectCast(internalValue, Double), Decimal)
                ElseIf TypeOf Me.internalValue Is Byte Then
                    Return CType(DirectCast(internalValue, Byte), Decimal)
                ElseIf TypeOf Me.internalValue Is Decimal Then
                    Return CType(DirectCast(internalValue, Decimal), Decimal)
                ElseIf TypeOf Me.internalValue Is SByte Then
                    Return CType(DirectCast(internalValue, SByte), Decimal)
                ElseIf TypeOf Me.internalValue Is UInt16 Then
                    Return CType(DirectCast(internalValue, UInt16), Decimal)
                ElseIf TypeOf Me.internalValue Is UInt32 Then
                    Return CType(DirectCast(internalValue, UInt32), Decimal)
                ElseIf TypeOf Me.internalValue Is UInt64 Then
                    Return CType(DirectCast(internalValue, System.UInt64), Decimal)
                Else
                    Return CDec(0)
                End If
			End Get
			Set(ByVal Value As Decimal)
				' The value is stored as a Decimal, so GetCanonicalValue later prints it with at
				' most six fractional digits.
				SetInternalValue(Value)
			End Set
		End Property

		''' <summary>
		''' Sets the internal value.
		''' </summary>
		''' <param name="internalValue">The value to set.</param>
		Protected Overrides Sub SetInternalValue(ByVal internalValue As Object)
			' Read-only and protected fields ignore every write without raising an error, so the
			' property setters and SetCanonicalValue have no effect on them.
			If Me.access = XFAContentAccess.ReadOnly OrElse Me.access = XFAContentAccess.Protected Then
				Exit Sub
			End If

            ' Only boxed numeric types or Nothing are accepted, and Nothing clears the value. A
            ' numeric string such as "12" is rejected with ArgumentException.
            If TypeOf internalValue Is Byte OrElse TypeOf internalValue Is Decimal OrElse TypeOf internalValue Is Double OrElse TypeOf internalValue Is Single OrElse TypeOf internalValue Is Int32 OrElse TypeOf internalValue Is Int64 OrElse TypeOf internalValue Is [SByte] OrElse TypeOf internalValue Is Short OrElse TypeOf internalValue Is UInt32 OrElse TypeOf internalValue Is UInt64 OrElse TypeOf internalValue Is UInt16 OrElse TypeOf internalValue Is System.Single OrElse TypeOf internalValue Is System.Double OrElse TypeOf internalValue Is System.Byte OrElse TypeOf internalValue Is System.Decimal OrElse TypeOf internalValue Is System.Int16 OrElse TypeOf internalValue Is System.Int32 OrElse TypeOf internalValue Is System.Int64 OrElse TypeOf internalValue Is System.SByte OrElse TypeOf internalValue Is System.UInt16 OrElse TypeOf internalValue Is System.UInt32 OrElse TypeOf internalValue Is System.UInt64 OrElse internalValue Is Nothing Then
                Me.internalValue = internalValue

                Me.UpdateXmlNode()
                Me.SynchronizeAcroFormField()
            Else
                Throw New ArgumentException("The field accepts only int, double and decimal values.", "Value")
            End If
        End Sub

        ''' <summary>
        ''' Builds the display text by translating the picture clause into a .NET custom numeric
        ''' format and applying it to DecimalValue under the culture named by GetNextLocale. Any
        ''' failure, such as an unknown locale name or a value that cannot convert to Decimal, falls
        ''' back to the base formatting.
        ''' </summary>
        Protected Friend Overrides Function GetFormattedValue() As String
            Try
                Dim culture As New CultureInfo(CType(Me, XFABasicContainer).GetNextLocale())
                ' The default pattern has no grouping, at least one integer digit and up to six
                ' fractional digits. So 1234.5 formats as 1234.5 and 0.1234567 as 0.123457.
                Dim numberPattern As String = "###0.######"
                Dim numberValue As Decimal = Me.DecimalValue

                ' Picture symbols are upper-cased and then mapped: Z and 8 become optional digits
                ' (#), 9 becomes a required digit (0), S is dropped and V becomes the culture's
                ' decimal point. For example, ZZ9V99 becomes ##0.00, so 5.5 shows as 5.50, or as
                ' 5,50 under a culture that uses a comma.
                If Me.picture.Length > 0 Then
                    numberPattern = Me.picture.ToUpper()
                    numberPattern = numberPattern.Replace("Z", "#")
                    numberPattern = numberPattern.Replace("8", "#")
                    numberPattern = numberPattern.Replace("9", "0")
                    numberPattern = numberPattern.Replace("S", "")
                    numberPattern = numberPattern.Replace("V", ".")
                    ' A doubled $$ collapses to a single $ before each $ is swapped for the
                    ' culture's currency symbol. For example, $ZZ9 under en-US becomes $##0.
                    If numberPattern.IndexOf("$") <> -1 Then
                        numberPattern = numberPattern.Replace("$$", "$")
                        numberPattern = numberPattern.Replace("$", culture.NumberFormat.CurrencySymbol)
                    End If
                End If

                Return numberValue.ToString(numberPattern, culture)
            Catch
                Return MyBase.GetFormattedValue()
            End Try
        End Function

		''' <summary>
		''' Returns the field value in canonical text format.
		''' </summary>
		Protected Friend Overrides Function GetCanonicalValue() As String
			' The stored type, not the declared value type, picks the text form. Floating values
			' use at most six fractional digits in the invariant culture, so 1234.56789012 gives
			' 1234.56789 and 3.0 gives 3.
			If TypeOf Me.internalValue Is [Single] OrElse TypeOf Me.internalValue Is [Double] OrElse TypeOf Me.internalValue Is System.Single OrElse TypeOf Me.internalValue Is System.Double Then
				Return Me.FloatValue.ToString("###0.######", CultureInfo.InvariantCulture)
            ElseIf TypeOf Me.internalValue Is [Decimal] OrElse TypeOf Me.internalValue Is System.Decimal Then
                Return Me.DecimalValue.ToString("###0.######", CultureInfo.InvariantCulture)
            ElseIf TypeOf Me.internalValue Is Byte OrElse TypeOf Me.internalValue Is [Int32] OrElse TypeOf Me.internalValue Is [Int64] OrElse TypeOf Me.internalValue Is [SByte] OrElse TypeOf Me.internalValue Is Short OrElse TypeOf Me.internalValue Is [UInt32] OrElse TypeOf Me.internalValue Is [UInt64] OrElse TypeOf Me.internalValue Is UInt16 OrElse TypeOf Me.internalValue Is System.Byte OrElse TypeOf Me.internalValue Is System.Int16 OrElse TypeOf Me.internalValue Is System.Int32 OrElse TypeOf Me.internalValue Is System.Int64 OrElse TypeOf Me.internalValue Is System.SByte OrElse TypeOf Me.internalValue Is System.UInt16 OrElse TypeOf Me.internalValue Is System.UInt32 OrElse TypeOf Me.internalValue Is System.UInt64 Then
                Return Me.IntValue.ToString(CultureInfo.InvariantCulture)
            Else
				' An unset value gives an empty string.
				Return ""
			End If
		End Function

		''' <summary>
		''' Sets the field value from text in canonical format.
		''' </summary>
		''' <param name="canonicalValue">The value to be set in canonical format.</param>
		Protected Friend Overrides Sub SetCanonicalValue(ByVal canonicalValue As String)
			Try
				' Parsing follows the declared value type, not the stored one, and always uses the
				' invariant culture with a period as the decimal point. A value type other than
				' Integer, Float or Decimal leaves the field unchanged.
				If Me.valueType = XFAContentType.Integer Then
					Me.IntValue = Integer.Parse(canonicalValue, CultureInfo.InvariantCulture)
				End If

                If Me.valueType = XFAContentType.Float Then
					Me.FloatValue = Double.Parse(canonicalValue, CultureInfo.InvariantCulture)
				End If

                If Me.valueType = XFAContentType.Decimal Then
					Me.DecimalValue = Decimal.Parse(canonicalValue, CultureInfo.InvariantCulture)
				End If
			Catch
				' Any parse failure clears the field. For example, 12.5 under an Integer value
				' type makes Integer.Parse throw, so Value becomes Nothing.
				Me.Value = Nothing
			End Try
		End Sub
	End Class
End Namespace
