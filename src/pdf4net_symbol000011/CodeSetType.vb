' Code set states, with Unknown at -1 and the others numbered from 0 in the order declared.
Namespace pdf4net_symbol000011
	Friend Enum CodeSetType
		Unknown = -1
		CodeSetA
		CodeSetB
		CodeSetC
		CodeSetBFnc1
		CodeSetCFnc1
		CodeSetCShiftB
		CodeSetCDoubleShiftB
	End Enum
End Namespace
