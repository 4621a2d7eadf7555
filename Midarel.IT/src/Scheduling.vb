''' <summary>
''' Scheduling periods: None is -1, and Daily, Weekly and Monthly count up from 0.
''' </summary>
Public Enum Scheduling
	None = -1
	Daily = 0
	Weekly = 1
	Monthly = 2
End Enum
