' Converts a single CalGray component to an RGB color. The constructor reads /WhitePoint,
' /BlackPoint and /Gamma from the dictionary in element 1 of the color-space array, or from a
' stream's dictionary. pdf4net_symbol00003 raises the component to the gamma and scales the white
' point by it to get XYZ. It then maps XYZ to linear RGB and applies the sRGB transfer curve with
' clipping. Missing points get defaults after parsing, and pdf4net_symbol00001 reports
' "/DeviceRGB".
Namespace pdf4net_symbol00007
    Friend Class pdf4net_symbol000031
        Inherits Global.pdf4net_symbol000061.ac
        ' default values for /CalGray color space
        ' initial values are black point = [0 0 0], gamma value is 1
        Private whitePoint As Single()
        ''' <summary>
        ''' Filled with three zeros when the dictionary gives none.
        ''' </summary>
        Private blackPoint As Single()

        ' A-component gamma value
        Private gamma As Single = 1.0F

        ''' <summary>
        ''' Set to "/DeviceRGB" in the constructor and not changed afterwards.
        ''' </summary>
        Private alternateSpace As String

        Public Sub New(ByVal type As String)
            Me.New(type, Nothing)
        End Sub

        Public Sub New(ByVal type As String, ByVal colorSpaceObject As Global.pdf4net_symbol00008.pdf4net_symbol000011)
            MyBase.New(type, colorSpaceObject)
            Dim arrColorspace As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(colorSpaceObject, Global.pdf4net_symbol000051.pdf4net_symbol00005)

            ' default device rgb
            alternateSpace = "/DeviceRGB"

            ' Count > 1 makes element 1 safe to index; a non-array object skips all parsing and
            ' leaves gamma at its initial 1.
            If Not arrColorspace Is Nothing AndAlso arrColorspace.pdf4net_symbol00002().Count > 1 Then

                Dim colorSpaceDict As Global.pdf4net_symbol00001.pdf4net_symbol00002 = TryCast(arrColorspace.pdf4net_symbol00002()(1), Global.pdf4net_symbol00001.pdf4net_symbol00002)
                If colorSpaceDict Is Nothing Then
                    Dim stmObj As Global.pdf4net_symbol000051.pdf4net_symbol00008 = TryCast(arrColorspace.pdf4net_symbol00002()(1), Global.pdf4net_symbol000051.pdf4net_symbol00008)
                    If Not stmObj Is Nothing Then
                        colorSpaceDict = stmObj.pdf4net_symbol00004()
                    End If
                End If
                If Not colorSpaceDict Is Nothing Then

                    Dim whitePointObj As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(colorSpaceDict.aof()(CObj("/WhitePoint")), Global.pdf4net_symbol000051.pdf4net_symbol00005)
                    If Not whitePointObj Is Nothing Then
                        Me.whitePoint = whitePointObj.ebm()
                    End If

                    Dim blackPointObj As Global.pdf4net_symbol000051.pdf4net_symbol00005 = TryCast(colorSpaceDict.aof()(CObj("/BlackPoint")), Global.pdf4net_symbol000051.pdf4net_symbol00005)
                    If Not blackPointObj Is Nothing Then
                        Me.blackPoint = blackPointObj.ebm()
                    End If

                    ' Unlike the array entries, gamma is read through the two-argument aof with 1
                    ' as the second argument, and this runs whenever a dictionary was found.
                    Me.gamma = colorSpaceDict.aof("/Gamma", 1)
                End If
            End If

            ' The conversion reads white point entries 0..2 directly, so a parsed array needs at
            ' least three entries. The default is used only when the dictionary gave none.
            If Me.whitePoint Is Nothing Then
                Me.whitePoint = New Single() {0.9505F, 1.0F, 1.089F}
            End If
            If Me.blackPoint Is Nothing Then
                Me.blackPoint = New Single(2) {}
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

            ' Only exactly one component is converted; other lengths, or Nothing, return ae(0, 0,
            ' 0).
            If Not values Is Nothing AndAlso values.Length = 1 Then

                ' Conversion from XYZ to RGB http://www.easyrgb.com/Eindex.php?X=MATH
                Dim xx As Double = Me.whitePoint(0) * (values(0) ^ Me.gamma)
                ' The gray level scales all three white point entries by the same factor, so level
                ' 0 gives X = Y = Z = 0.
                Dim yy As Double = Me.whitePoint(1) * (values(0) ^ Me.gamma)
                Dim zz As Double = Me.whitePoint(2) * (values(0) ^ Me.gamma)

                Dim colors(2) As Double
                ' These coefficients are rounded to four places. With level 1, gamma 1 and the
                ' default white point, the rows sum to about 1.0002, 1.0001 and 0.9999.
                colors(0) = (xx * 3.241 - yy * 1.5374 - zz * 0.4986)
                colors(1) = (-xx * 0.9692 + yy * 1.876 + zz * 0.0416)
                colors(2) = (xx * 0.0556 - yy * 0.204 + zz * 1.057)

                For i As Integer = 0 To 2
                    ' The following values are clipped to the range 0.0 - 1.0:
                    ' e.g. if R > 1, R := 1
                    colors(i) = If(colors(i) <= 0.0031308, 12.92 * colors(i), 1.055 * (colors(i) ^ (1.0 / 2.4)) - 0.055)
                    ' Those sums end up at 1, 1 and about 1.0. Level 0.5 gives linear values near
                    ' 0.5, which the curve lifts to about 0.735 each.
                    colors(i) = If(colors(i) > 1.0, 1.0, If(colors(i) < 0.0, 0.0, colors(i)))
                Next i

                ' Narrowed to Single for ae.
                cs = New Global.pdf4net_symbol00004.ae(CSng(colors(0)), CSng(colors(1)), CSng(colors(2)))
            End If

            Return cs
        End Function

    End Class
End Namespace
