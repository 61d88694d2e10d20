''' <summary>
''' Gives fixed integer codes to ten hardware button names, visible only within this assembly.
''' </summary>
Friend Enum HardwareButtons
  Hardware1 = &HC1
  Hardware2 = &HC2
  Hardware3 = &HC3
  Hardware4 = &HC4
  Hardware5 = &HC5
  Hardware10 = &HD
  Hardware11 = &H25
  Hardware12 = &H27
  Hardware13 = &H26
  Hardware14 = &H28
End Enum
