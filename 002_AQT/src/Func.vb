''' <summary>
''' The batch command verbs, numbered as find_aqtcomm_cmd_number numbers them: the 1-based place
''' of the verb in AQTCOMM_VERBS (Module2.vb). Some are named after what they run, not after the
''' verb: COMPSCHEMA is the CONNECT verb, CONNECT the PARMS verb, COMPFILE the COMPSCHEMA verb,
''' COMMENT the QUERYINFO verb (nothing to do), OPENXLFILE the LAYOUT verb, and CSVEXPORT the
''' OUTPUT verb.
''' </summary>
Friend Enum Func As Short
    CSVEXPORT = 1
    COMPSCHEMA = 2
    COMMENT = 3
    CONNECT = 4
    USE = 5
    COMPFILE = 6
    STARTUP = 7
    OPTIONS = 8
    INCLUDE = 9
    QUERYPARM = 10
    SETPARM = 11
    LOAD = 12
    DATACOMP = 13
    EXPORT = 14
    TRAN = 15
    DISCONNECT = 16
    CLOSEXL = 17
    OPENXLFILE = 18
    RENAMEBUTTON = 19
    CLOSEXLFILE = 20
    CHART = 21
    SHOWREG = 22
    OBJCOMP = 23
    LOADMUL = 24
    DELPARM = 25
    SLEEP = 26
    COMPMUL = 27
    ACTIVATE = 28
    DEACTIVATE = 29
    DDLGEN = 30
    LOGMSG = 31
    SETENV = 32
    OSCMD = 33
    CAPTION = 34
    COLFORMAT = 35
    GRID = 36
End Enum
