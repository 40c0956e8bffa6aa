' Two shared name-to-code maps that hold Nothing until some code assigns them.
Namespace pdf4net_symbol00002
	Friend Class PostScriptEncodings
		Friend Shared StandardEncodingMap As Dictionary(Of String, Integer)

		Friend Shared AlternateEncodingMap As Dictionary(Of String, Integer)
	End Class
End Namespace
