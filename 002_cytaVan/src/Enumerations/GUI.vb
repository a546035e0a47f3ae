' Enums for debug mode, runtime mode and data source; because they sit in a Module, code in the
' namespace can name them without the GUI prefix.
Namespace Enumerations
    Public Module GUI
        Public Enum DebugMode
            NotSet = 0
            Debug = 1
            Local = 2
            LocalHost = 3
        End Enum

        Public Enum RuntimeMode
            UI = 0
            Service = 1
        End Enum

        Public Enum SourceType
            None = 0
            FileTXT = 1
            FileCSV = 2
            FileXLS = 3
            FileXML = 4
            FileReg = 5
            FileIPSA = 6 'GARVAREN Attendant
            FileCustom = 7

            ''' <summary>
            ''' Values 1 to 7 are file formats, while Device and Server are sources that are not
            ''' files.
            ''' </summary>
            Device = 8
            Server = 9
        End Enum
    End Module
End Namespace
