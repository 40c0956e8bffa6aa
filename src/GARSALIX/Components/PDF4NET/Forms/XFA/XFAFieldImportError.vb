Imports System.Runtime.InteropServices

Namespace GARSALIX.Components.PDF4NET.Forms.XFA


    ''' <summary>
    ''' Represents the exception that was thrown by <see cref="XFAForm.ImportDataToSourceSet">XFAForm.ImportDataToSourceSet</see> method.
    ''' </summary>
    ''' 
    <ComVisible(True)> _
    Public Class XFAFieldImportError

#Region "Fields"

        ''' <summary>
        ''' Gets the field for which the error is reported.
        ''' </summary>
        ''' <value>The field for which the error is reported.</value>
        Public ReadOnly Property Field() As XFAField
            Get
                Return m_field
            End Get
        End Property

        ''' <summary>
        ''' Gets the exception that represents the import error.
        ''' </summary>
        ''' <value>The exception that represents the import error.</value>
        Public ReadOnly Property Exception() As Exception
            Get
                Return m_exception
            End Get
        End Property

#End Region

#Region "Initialization"

        ''' <summary>
        ''' Pairs a field with the exception raised while importing its data. Neither argument is
        ''' checked.
        ''' </summary>
        Friend Sub New(ByVal field As XFAField, ByVal exception As Exception)
            Me.m_field = field
            Me.m_exception = exception
        End Sub

#End Region

#Region "Implementation"

        ''' <summary>
        ''' Set only in the constructor, so an error record never changes.
        ''' </summary>
        Private m_field As XFAField
        Private m_exception As Exception

#End Region

    End Class

End Namespace
