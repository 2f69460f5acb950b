''' <summary>
''' ICMP message header with type, code, checksum, identifier and sequence number, followed by a
''' Data byte array.
''' </summary>
Friend Structure IcmpHeader
    Dim i_type As Byte    ' Type
    Dim i_code As Byte    ' Sub Type
    Dim i_cksum As Short   ' Checksum
    Dim i_id As Short     ' Identification
    Dim i_seq As Short    ' Sequence number
    Dim Data() As Byte       ' Data block
End Structure
