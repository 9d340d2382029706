''' <summary>
''' Integer codes for observer notifications; clse and errr share the value 1.
''' </summary>
Public Module commandName

    Public Const errr = 1
    Public Const prog = 2
    Public Const strt = 3
    Public Const cplt = 4
    Public Const warn = 5
    Public Const updt = 6
    Public Const upls = 7

    Public Const clse = 1

End Module
