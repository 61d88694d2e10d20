''' <summary>
''' Each non-zero value is a distinct bit, so values combine with Or; Modkeyup is 1 &lt;&lt; 12,
''' which is 4096.
''' </summary>
Friend Enum KeyModifiers
  None = 0
  Alt = &H1
  Control = &H2
  Shift = &H4
  Windows = &H8
  Modkeyup = 1 << 12
End Enum
