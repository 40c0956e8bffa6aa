' Chooses which object group applies: all objects, shared objects, or non-shared objects, numbered
' 0 to 2.
Namespace pdf4net_symbol000011
	Friend Enum ChunkObjects
		AllObjects
		SharedObjects
		NonSharedObjects
	End Enum
End Namespace
