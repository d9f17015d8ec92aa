''' <summary>
''' PinInMemory and UnPinInMemory move the object between the two PinnedStates, and IsPinned reports
''' which one holds.
''' </summary>
Public Interface IPinnable

	''' <summary>
	''' With no explicit values, Pinned is 0 and Unpinned is 1, in declaration order.
	''' </summary>
	Enum PinnedStates As Integer
		''' <summary>
		''' the object of type <see cref="IPinnable"/> is meant to be unevictable from the program memory.
		''' </summary>
		''' <remarks></remarks>
		Pinned
		''' <summary>
		''' the object of type <see cref="IPinnable"/> is no longer required to be unevictable from the program memory.
		''' </summary>
		''' <remarks></remarks>
		Unpinned
	End Enum

	''' <summary>
	''' Tells that the implementor of this interface should remain in the program memory
	''' it was initially created in.
	''' </summary>
	''' <remarks></remarks>
	Sub PinInMemory()

	''' <summary>
	''' Allows that the current object to be cached out.
	''' </summary>
	''' <remarks></remarks>
	Sub UnPinInMemory()

	''' <summary>
	''' Gets a <see cref="Boolean"/> which equals to <c>True</c> only if the object is
	''' currently pinned in program memory.
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	ReadOnly Property IsPinned As Boolean

End Interface
