Namespace Symeren
''' <summary>The editions, as UtilSymeren.SystemName holds them: 14 for the assembly "sfb" (Mk-II), 18 for "srk".</summary>
Public Enum SystemList
    TAG = 14
    Symeren = 18
End Enum

''' <summary>The edition whose line of the version file (SymerenFBA / Symeren2016) gives the new version.</summary>
Public Enum SystemNameEnum
    SymerenTurbo = 14
    SymerenTurbo2016 = 18
End Enum

''' <summary>Editions run on the remote server; SystemName is never set to one by this program.</summary>
Public Enum SystemNames
    ramserver = 20
End Enum

''' <summary>OEM editions; SystemName is never set to one by this program.</summary>
Public Enum SoftVer
    KCK = 30
End Enum

''' <summary>Condition codes compared with frmSyuppin.Condition and OtherSeller.ConditionSymeren.</summary>
Public Enum ConditionItem
    ShiyoZumi = 6
    Rare = 9
End Enum
End Namespace
