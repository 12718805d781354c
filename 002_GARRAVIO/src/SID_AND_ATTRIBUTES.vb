''' <summary>
''' Holds an unmanaged SID pointer and its 32-bit attribute flags in native field order.
''' </summary>
Friend Structure SID_AND_ATTRIBUTES
    Friend Sid As IntPtr
    Friend Attributes As System.UInt32
End Structure
