' Keeps a 32768-byte circular buffer of decompressed output: Write adds a literal byte, Repeat
' copies an earlier run, CopyStored takes bytes straight from an input buffer, and CopyOutput
' hands waiting bytes to the caller. windowEnd is the next write position and windowFilled counts
' bytes written but not yet copied out, so every writer must stay within GetFreeSpace. Indexes
' wrap by And with windowMask, which works because the size is a power of two.
Namespace pdf4net_symbol00004

	Friend Class SlidingWindow

		Private windowEnd As Integer
		Private windowFilled As Integer

		Public Sub Write(ByVal value As Integer)
			Dim previousFilled As Integer = windowFilled
			windowFilled = previousFilled + 1
			If previousFilled = windowSize Then
				Throw New InvalidOperationException("Window full")
			End If
			buffer(windowEnd) = CByte(value And &HFF)
			windowEnd += 1
			windowEnd = windowEnd And windowMask
		End Sub

		Private Sub SlowRepeat(ByVal repStart As Integer, ByVal length As Integer, ByVal distance As Integer)
			Do While length > 0
				length -= 1
				buffer(windowEnd) = buffer(repStart)
				windowEnd += 1
				repStart += 1
				windowEnd = windowEnd And windowMask
				repStart = repStart And windowMask
			Loop
		End Sub

		Public Sub Repeat(ByVal length As Integer, ByVal distance As Integer)
			windowFilled += length
			If windowFilled > windowSize Then
				Throw New InvalidOperationException("Window full")
			End If
			' Goes distance bytes back with wraparound: windowEnd 5 and distance 10 give 32763.
			Dim repStart As Integer = (windowEnd - distance) And windowMask
			Dim border As Integer = windowSize - length
			' The fast path needs both runs to end before the buffer end; otherwise SlowRepeat
			' wraps each index on every byte.
			If repStart <= border AndAlso windowEnd < border Then
				' With length above distance the runs overlap and the byte loop rereads bytes it
				' just wrote, so distance 1 and length 4 repeat one byte four times.
				If length <= distance Then
					Array.Copy(buffer, repStart, buffer, windowEnd, length)
					windowEnd += length
				Else
					Do While length > 0
						length -= 1
						buffer(windowEnd) = buffer(repStart)
						windowEnd += 1
						repStart += 1
					Loop
				End If
			Else
				SlowRepeat(repStart, length, distance)
			End If
		End Sub

		Public Function CopyStored(ByVal inputBuffer As Global.pdf4net_symbol00009.pdf4net_symbol00002, ByVal length As Integer) As Integer
			length = Math.Min(Math.Min(length, windowSize - windowFilled), inputBuffer.hi())
			Dim tailLength As Integer = windowSize - windowEnd
			Dim copied As Integer
			' The head at index 0 is filled only if the tail up to the buffer end came back
			' complete.
			If length > tailLength Then
				copied = inputBuffer.pdf4net_symbol00001(buffer, windowEnd, tailLength)
				If copied = tailLength Then
					copied += inputBuffer.pdf4net_symbol00001(buffer, 0, length - tailLength)
				End If
			Else
				copied = inputBuffer.pdf4net_symbol00001(buffer, windowEnd, length)
			End If
			windowEnd = (windowEnd + copied) And windowMask
			windowFilled += copied
			Return copied
		End Function

		Public Sub SetDictionary(ByVal dictionary As Byte(), ByVal offset As Integer, ByVal length As Integer)
			If windowFilled > 0 Then
				Throw New InvalidOperationException()
			End If
			' Only the last 32768 bytes are kept; windowFilled stays 0, so they serve as history
			' for Repeat and are never copied out.
			If length > windowSize Then
				offset += length - windowSize
				length = windowSize
			End If
			Array.Copy(dictionary, offset, buffer, 0, length)
			windowEnd = length And windowMask
		End Sub

		Public Function GetFreeSpace() As Integer
			Return windowSize - windowFilled
		End Function

		Public Function GetAvailable() As Integer
			Return windowFilled
		End Function

		Public Function CopyOutput(ByVal output As Byte(), ByVal offset As Integer, ByVal length As Integer) As Integer
			Dim copyEnd As Integer = windowEnd
			If length > windowFilled Then
				length = windowFilled
			Else
				copyEnd = (windowEnd - windowFilled + length) And windowMask
			End If
			Dim copied As Integer = length
			' A positive tailLength means the range wraps: copyEnd 100 and length 300 copy 200
			' bytes from 32568, then 100 bytes from 0.
			Dim tailLength As Integer = length - copyEnd
			If tailLength > 0 Then
				Array.Copy(buffer, windowSize - tailLength, output, offset, tailLength)
				offset += tailLength
				length = copyEnd
			End If
			Array.Copy(buffer, copyEnd - length, output, offset, length)
			windowFilled -= copied
			If windowFilled < 0 Then
				Throw New InvalidOperationException()
			End If
			Return copied
		End Function

		Public Sub Reset()
			windowEnd = 0
			windowFilled = 0
		End Sub

		Private buffer As Byte() = New Byte(windowSize - 1) {}

		Public Sub New()
		End Sub

		Private Shared windowSize As Integer = 32768
		Private Shared windowMask As Integer = windowSize - 1

	End Class

End Namespace
