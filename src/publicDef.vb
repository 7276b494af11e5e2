''' <summary>
''' Declares a program-wide clsLicense variable that other modules can reach by name.
''' </summary>
Module publicDef
    Public gclsLicense As clsLicense
End Module
