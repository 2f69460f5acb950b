''' <summary>
''' Holds the fields of an IP packet header as separate members: header length and version, service
''' type, total length, identifier, fragment flags, TTL, protocol, checksum, and the source and
''' destination addresses.
''' </summary>
Friend Structure IPHeader
    Dim h_len As Short        ' Header length
    Dim version As Short      ' Packets version
    Dim Tos As Byte      ' Packets type of service
    Dim total_len As Short    ' Total packet length
    Dim ident As Short        ' Unique identifier
    Dim frag_and_flags As Short  ' Flags
    Dim TTL As Byte      ' Time to live
    Dim proto As Byte    ' Message protocols
    Dim Checksum As Short     ' Header checksum
    Dim sourceIP As Long      ' Packets origination
    Dim destIP As Long        ' Packets destination
End Structure
