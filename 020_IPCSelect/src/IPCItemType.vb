''' <summary>
''' Powers of two, so types combine: IPC Or CPC = 9.
''' </summary>
<Flags()> _
Public Enum IPCItemType As Byte
    NONE = 0
    IPC = 1
    ECLA = 2
    ICO = 4
    CPC = 8
    ''' <summary>
    ''' The ECLA flag under the name the IPC chart form uses.
    ''' </summary>
    Eclaetc = ECLA
End Enum
