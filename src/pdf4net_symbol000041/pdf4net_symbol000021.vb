' Converts three CalRGB components to an RGB color. The constructor reads gamma, matrix, white
' point and black point from the dictionary in element 1 of the color-space array, then fills
' defaults for anything missing. pdf4net_symbol00003 raises each component to its gamma and
' combines the results through the matrix into XYZ. It then maps XYZ to linear RGB and applies the
' sRGB transfer curve with clipping. pdf4net_symbol00001 reports "/DeviceRGB" for this space.
Namespace pdf4net_symbol000041
    ''' <summary>
    ''' Represents a RGB-based calibrated color space.
    ''' </summary>
    Friend Class pdf4net_symbol000021
        Inherits Global.pdf4net_symbol000061.ac
        ' default values for /CalRGB color space
        ' initial values are black point = [0 0 0],
        ' default gamma values are 1 = A, B and C
        ' default value for matrix is the identity matrix
        Private whitePoint As Single()
        ''' <summary>
        ''' Holds three numbers when present and defaults to three zeros.
        ''' </summary>
        Private blackPoint As Single()
        ''' <summary>
        ''' Holds one exponent per input component. The conversion indexes 0..2, so fewer than three
        ''' entries throw IndexOutOfRangeException.
        ''' </summary>
        Private gamma As Single()
        ''' <summary>
        ''' Holds nine numbers read as three consecutive triples; entries 0..2 weight the first
        ''' input component.
        ''' </summary>
        Private matrix As Single()

        ''' <summary>
        ''' Returned through pdf4net_symbol00001; nothing in this class changes it from
        ''' "/DeviceRGB".
        ''' </summary>
        Private alternateSpace As String

        Public Sub New(ByVal type As String)
            Me.New(type, Nothing)
        End Sub

        Public Sub New(ByVal type As String, ByVal colorSpaceObject As Global.pdf4net_symbol00008.pdf4net_symbol000011)
            MyBase.New(type, colorSpaceObject)

            ' TryCast yields Nothing for a non-array object or Nothing. Parsing is then skipped
            ' and every field takes its default.
            Dim arrColorspace As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(colorSpaceObject, Global.pdf4net_symbol000051.pdf4net_symbol00005)

            ' default device rgb
            alternateSpace = "/DeviceRGB"

            ' Count > 1 makes sure element 1 exists before it is indexed.
            If Not arrColorspace Is Nothing AndAlso arrColorspace.pdf4net_symbol00002().Count > 1 Then

                Dim colorSpaceDict As Global.pdf4net_symbol00001.pdf4net_symbol00002 = TryCast(arrColorspace.pdf4net_symbol00002()(1), Global.pdf4net_symbol00001.pdf4net_symbol00002)
                If colorSpaceDict Is Nothing Then
                    ' When element 1 is a stream instead of a dictionary, the dictionary returned
                    ' by the stream's pdf4net_symbol00004 is used.
                    Dim stmObj As Global.pdf4net_symbol000051.pdf4net_symbol00008 = TryCast(arrColorspace.pdf4net_symbol00002()(1), Global.pdf4net_symbol000051.pdf4net_symbol00008)
                    If Not stmObj Is Nothing Then
                        colorSpaceDict = stmObj.pdf4net_symbol00004()
                    End If
                End If
                If Not colorSpaceDict Is Nothing Then

                    ' Each entry is kept only if aof returns an array; any other type leaves the
                    ' field Nothing, to be filled below.
                    Dim whitePointObj As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(colorSpaceDict.aof()(CObj("/WhitePoint")), Global.pdf4net_symbol000051.pdf4net_symbol00005)
                    If Not whitePointObj Is Nothing Then
                        Me.whitePoint = whitePointObj.ebm()
                    End If

                    Dim blackPointObj As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(colorSpaceDict.aof()(CObj("/BlackPoint")), Global.pdf4net_symbol000051.pdf4net_symbol00005)
                    If Not blackPointObj Is Nothing Then
                        Me.blackPoint = blackPointObj.ebm()
                    End If

                    Dim gammaObj As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(colorSpaceDict.aof()(CObj("/Gamma")), Global.pdf4net_symbol000051.pdf4net_symbol00005)
                    If Not gammaObj Is Nothing Then
                        Me.gamma = gammaObj.ebm()
                    End If

                    Dim matrixObj As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(colorSpaceDict.aof()(CObj("/Matrix")), Global.pdf4net_symbol000051.pdf4net_symbol00005)
                    If Not matrixObj Is Nothing Then
                        Me.matrix = matrixObj.ebm()
                    End If

                End If
            End If

            ' Defaults run after parsing, so they fill only what the dictionary did not supply.
            If Me.whitePoint Is Nothing Then
                Me.whitePoint = New Single() {0.9505F, 1.0F, 1.089F}
            End If
            If Me.blackPoint Is Nothing Then
                ' New Single(2) declares an upper bound of 2, which gives three zeros.
                Me.blackPoint = New Single(2) {}
            End If

            If Me.gamma Is Nothing Then
                Me.gamma = New Single() {1, 1, 1}
            End If
            If Me.matrix Is Nothing Then
                Me.matrix = New Single() {1, 0, 0, 0, 1, 0, 0, 0, 1}
            End If
        End Sub

        Public Overrides ReadOnly Property pdf4net_symbol00001() As String
            Get
                Return alternateSpace
            End Get
        End Property

        Public Overrides Function pdf4net_symbol00003(ByVal values() As Single) As Global.pdf4net_symbol000021.pdf4net_symbol000031
            ' set to black (light on)
            Dim cs As Global.pdf4net_symbol000021.pdf4net_symbol000031 = New Global.pdf4net_symbol00004.ae(0, 0, 0)

            ' For any other length, or for Nothing, the ae(0, 0, 0) set above is returned.
            If Not values Is Nothing AndAlso values.Length = 3 Then
                ' http://www.w3.org/TR/PDF/
                '  [ X ]         [ A00 A10 A20 ] [ (r ^ Gr) ]
                '  | Y | = Lmn * | A01 A11 A21 | * | (g ^ Gg) |
                '  [ Z ]         [ A02 A12 A22 ] [ (b ^ Gb) ]
                ' 
                ' X | Y | Z = Lmn Matrix * [A,B,C values]
                '
                ' Conversion from XYZ to RGB http://www.easyrgb.com/Eindex.php?X=MATH

                Dim xx As Double = Me.matrix(0) * (values(0) ^ Me.gamma(0)) + Me.matrix(3) * (values(1) ^ Me.gamma(1)) + Me.matrix(6) * (values(2) ^ Me.gamma(2))
                ' Each input scales one column of the matrix. With the identity matrix, unit gammas and values
                ' (0.9505, 1.0, 1.089), the sums come out unchanged.
                Dim yy As Double = Me.matrix(1) * (values(0) ^ Me.gamma(0)) + Me.matrix(4) * (values(1) ^ Me.gamma(1)) + Me.matrix(7) * (values(2) ^ Me.gamma(2))
                ' Z uses entries 2, 5 and 8, so each triple's position matches the X, Y, Z row it
                ' feeds.
                Dim zz As Double = Me.matrix(2) * (values(0) ^ Me.gamma(0)) + Me.matrix(5) * (values(1) ^ Me.gamma(1)) + Me.matrix(8) * (values(2) ^ Me.gamma(2))

                Dim colors(2) As Double
                ' Uses the XYZ-to-linear-RGB coefficients. With X = Y = Z = 1 the three rows sum
                ' to about 1.2048, 0.9483 and 0.9089.
                colors(0) = (xx * 3.2404790 - yy * 1.5371500 - zz * 0.4985350)
                colors(1) = (-xx * 0.9692560 + yy * 1.8759920 + zz * 0.0415560)
                colors(2) = (xx * 0.0556480 - yy * 0.2040430 + zz * 1.0573110)

                ' Each channel gets the curve first and the clip second, so the clip always has
                ' the last word and results stay within 0..1.
                For i As Integer = 0 To 2
                    ' The following values are clipped to the range 0.0 - 1.0:
                    ' e.g. if R > 1, R := 1
                    colors(i) = If(colors(i) <= 0.0031308, 12.92 * colors(i), 1.055 * (colors(i) ^ (1.0 / 2.4)) - 0.055)
                    ' The curve turns 1.2048 into about 1.085, which is clipped to 1, and turns
                    ' 0.9483 and 0.9089 into about 0.977 and 0.959. A negative sum stays negative
                    ' through the linear branch and is clipped to 0.
                    colors(i) = If(colors(i) > 1.0, 1.0, If(colors(i) < 0.0, 0.0, colors(i)))
                Next i

                ' The Double results are narrowed to Single for ae.
                cs = New Global.pdf4net_symbol00004.ae(CSng(colors(0)), CSng(colors(1)), CSng(colors(2)))
            End If

            Return cs
        End Function
    End Class
End Namespace
