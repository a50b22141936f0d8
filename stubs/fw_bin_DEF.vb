' Stand-in: the PIC32 board's own firmware, which is not to be had here. A blank placeholder that
' the program hands to DLL_USB_INIT as it would hand the real one.
Public Module fw_bin_DEF
    Public ReadOnly fw_bin_HEX As Byte() = New Byte() {}
End Module
