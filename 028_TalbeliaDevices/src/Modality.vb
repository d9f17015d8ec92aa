''' <remarks>
''' Modality means distinct form but is used to define from what family of devices we will choose
''' to connect to the digitizer.
''' </remarks>
Public Enum Modality
	''' <summary>
	''' This can contain any sensor. If we plug a mammo sensor (kV-Stack, Clamp or Dose diode...), then 
	''' The device should be unuseable.
	''' </summary>
	General
	''' <summary>
	''' We have two sub classes but it can only contain Clamp, KVStack One kind of Dose Diode and 
	''' 1 kind of Ion Chamber.
	''' </summary>
	Mammo
	''' <summary>
	''' We have another two sub classes (one for the patient's trackers and one for the unstack)
	''' </summary>
	CT
End Enum
