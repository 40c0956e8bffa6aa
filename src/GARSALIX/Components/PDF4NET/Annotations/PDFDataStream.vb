Imports System.IO

Namespace PDFInternalObjects

	''' <summary>
	''' A stream object holding data as it is, such as the script a 3D stream runs when it is
	''' instantiated: a raw content stream under the names the 3D classes use.
	''' </summary>
	Friend Class PDFDataStream
		Inherits pdf4net_symbol00003.RawContentStreamObject

		''' <summary>
		''' Writes the stream taking its object number from objectNumber.
		''' </summary>
		Friend Overrides Sub SaveObject(ByVal outStream As Stream, ByRef objectNumber As Integer)
			pdf4net_symbol00003(outStream, objectNumber)
		End Sub

		Friend Sub AssignObjectsToPage(ByVal outStream As Stream)
			pdf4net_symbol00004(outStream)
		End Sub
	End Class

End Namespace
