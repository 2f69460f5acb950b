''' <summary>
''' The fields follow IPv4 header order but are not a byte image of it. Version and length are
''' separate Shorts instead of one shared byte, and VB Long is 64-bit. The fields add up to 31 bytes
''' against the 20-byte wire header, so convert the fields instead of overlaying raw bytes.
''' </summary>
Friend Structure IPHeader

    Dim h_len As Short  'This is the length of the header
    '5 * 32 bits which is 20 bytes

    Dim version As Short
    'This is the version of ip we are using.
    'If it does not equal 4 the stack discards
    'the packet. Server side only cares about
    'the h_len div 4 to determine the starting
    'of the following ICMP header.

    Dim Tos As Byte
    'This is the type of ip service. It only
    'has meaning in networks that support it
    'such as 802.1p networks. Normal networks
    'ignore this setting

    Dim total_len As Short
    'This is the length of the IP datagram. It
    'can be used to help the server side decide
    'when it has all the fragments of a dataframe.

    Dim ident As Short
    'This would be inserted into the ip header.
    'This value is normally incremented for each
    'packet sent. it can be used to reassemble
    'packets which may arrive out of order.

    Dim frag_and_flags As Short
    'Fragmentation flag for ip header. ICMP
    'packets should never be segmented so this
    'is always zero in this application.

    Dim TTL As Byte
    'This is the time to live value. This determines
    'how many routers the packet is willing to travel
    'through before it is discarded. 255 is the maximum

    Dim proto As Byte
    'This specifies the protocol of the data here
    'it is ICMP for this entire application.

    Dim Checksum As Short
    'Checksum is typically done in the ip layer of
    'the network.

    Dim sourceIP As Long
    'This variable container will hold the senders
    'ip.

    Dim destIP As Long
    'This is the ip address of the server.

End Structure

''' <summary>
''' The fixed part is 8 bytes (1+1+2+2+2). Data is an array reference rather than inline bytes, so
''' the payload must be copied after the fixed part.
''' </summary>
Friend Structure ICMPHeader

    Dim i_type As Byte           ' 8 bit integer ICMP type
    Dim i_code As Byte           ' 8 bit integer type sub code
    Dim i_cksum As Short          ' 16 bit integer checksum
    Dim i_id As Short             ' 16 bit integer identifier
    Dim i_seq As Short            ' 16 bit integer sequence
    Dim Data() As Byte      ' variable length data

End Structure
