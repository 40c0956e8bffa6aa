' Holds two strings for a CID font: a system-info value and a style value. PDFFontDescriptor
' places the style inside a /Style << ... >> entry. Both values can be replaced after
' construction.
Namespace GARSALIX.Components.PDF4NET.Graphics.Fonts

Friend Class CIDSystemInfo

    Private m_systemInfo As String
    Private m_style As String

    Friend Sub New(ByVal cidSystemInfo As String, ByVal style As String)
        m_systemInfo = cidSystemInfo
        m_style = style
    End Sub

    Friend Property SystemInfo As String
        Get
            Return m_systemInfo
        End Get
        Set(ByVal Value As String)
            m_systemInfo = Value
        End Set
    End Property

    Friend Property Style As String
        Get
            Return m_style
        End Get
        Set(ByVal Value As String)
            m_style = Value
        End Set
    End Property

End Class
End Namespace
