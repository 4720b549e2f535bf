' Registers fixed reserved identifiers with the CYVADOR library, one call per slot index: three
' CEIDs, six ECIDs and eleven SVIDs. The calls form a chain in which each runs only while the
' previous result is zero or more, so the first negative result skips every later call. The last
' result is logged and returned, so the caller can tell whether every registration succeeded.
Imports CyvaDor5
Imports Eng5AppVbDemo

Class class_SetRsvdVar
    Public shared function set_reserved_variable(fm as formMain) as integer
        fm.OutLog(" * set_reserved_variable()")

        Dim ei as integer
        ei = CYVADOR.class_Reserved_V.set_reserved_CEID(0, 2)
        If ei >= 0 Then ei = CYVADOR.class_Reserved_V.set_reserved_CEID(1, 999)
        If ei >= 0 Then ei = CYVADOR.class_Reserved_V.set_reserved_CEID(2, 15862)

        If ei >= 0 Then ei = CYVADOR.class_Reserved_V.set_reserved_ECID(0, 1)
        If ei >= 0 Then ei = CYVADOR.class_Reserved_V.set_reserved_ECID(1, 2)
        If ei >= 0 Then ei = CYVADOR.class_Reserved_V.set_reserved_ECID(2, 512)
        If ei >= 0 Then ei = CYVADOR.class_Reserved_V.set_reserved_ECID(3, 513)
        If ei >= 0 Then ei = CYVADOR.class_Reserved_V.set_reserved_ECID(4, 4)
        If ei >= 0 Then ei = CYVADOR.class_Reserved_V.set_reserved_ECID(5, 7)

        If ei >= 0 Then ei = CYVADOR.class_Reserved_V.set_reserved_SVID(0, 8192)
        If ei >= 0 Then ei = CYVADOR.class_Reserved_V.set_reserved_SVID(1, 8193)
        If ei >= 0 Then ei = CYVADOR.class_Reserved_V.set_reserved_SVID(2, 8231)
        If ei >= 0 Then ei = CYVADOR.class_Reserved_V.set_reserved_SVID(3, 8233)
        If ei >= 0 Then ei = CYVADOR.class_Reserved_V.set_reserved_SVID(4, 8232)
        If ei >= 0 Then ei = CYVADOR.class_Reserved_V.set_reserved_SVID(5, 8240)
        If ei >= 0 Then ei = CYVADOR.class_Reserved_V.set_reserved_SVID(6, 8234)
        If ei >= 0 Then ei = CYVADOR.class_Reserved_V.set_reserved_SVID(7, 8250)
        ' Index 10 is set before 8 and 9, so if this call fails, slots 8 and 9 are never set.
        If ei >= 0 Then ei = CYVADOR.class_Reserved_V.set_reserved_SVID(10, 8251)
        If ei >= 0 Then ei = CYVADOR.class_Reserved_V.set_reserved_SVID(8, 8252)
        If ei >= 0 Then ei = CYVADOR.class_Reserved_V.set_reserved_SVID(9, 8253)

        fm.OutLog(" * set_reserved_variable() end ei=" & ei.ToString)
        set_reserved_variable = ei
    End Function
End Class
