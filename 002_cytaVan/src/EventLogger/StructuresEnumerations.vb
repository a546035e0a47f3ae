' Event log classification: source area, level, the kind of code being run, and list actions.
Namespace EventLogger
    Public Enum EventLogType
        General = 0
        Setting = 1
        Log = 2
        BaseClass = 3
        Device = 4
        Record = 5
        User = 6
        ''' <summary>
        ''' After 6 the values are not consecutive: R0701 is 41, and Desktop, Cloud and Custom each
        ''' pair a base with base plus one for their interface.
        ''' </summary>
        R0701 = 41
        Desktop = 50
        DesktopInterface = 51
        Cloud = 60
        CloudInterface = 61
        Custom = 90
        CustomInterface = 91
    End Enum
    ''' <summary>
    ''' No explicit values, so ERROR is 0 and StepByStep is 4; reordering the members changes their
    ''' numbers.
    ''' </summary>
    Public Enum EventLogLevel
        [ERROR]
        Result
        Info
        Debug
        StepByStep
    End Enum
    Public Enum EventLogStates
        SubNew
        [Sub]
        [Function]
        PropertyGet
        PropertySet
        [Structure]
        DataReading
        Executing
    End Enum
    Public Enum EventLogAction
        Clear = 0
        Add = 1
        Copy = 2
        Remove = 3
        GetIndex = 4
    End Enum
End Namespace
