' Shared enumerations and delegate types for the Symeren namespace; nothing here holds state or
' runs logic.
Namespace Symeren
''' <summary>
''' No explicit values are given, so members number from 0 in order: New is 0 and Club is 4. New is
''' bracketed because it is a keyword.
''' </summary>
Public Enum ConditionType
    [New]
    Used
    Collectible
    Refurbished
    Club
End Enum

Public Interface IMail
    Property Subject() As String
    Property MailBody() As String
    Property Email() As String
End Interface

''' <summary>
''' Numbering starts at 1 here and in the enums below, so a default zero value matches no named
''' member.
''' </summary>
Public Enum ItemClassificationEnum
    BASE_PRODUCT = 1
    OTHER = 2
    PRODUCT_BUNDLE = 3
    VARIATION_PARENT = 4
End Enum
Friend Delegate Function ChangPriceOnClickDelegate(ByVal str As String) As Integer
Public Enum ReplenishmentCategoryEnum
    ALLOCATED = 1
    BASICREPLENISHMENT = 2
    INSEASON = 3
    LIMITEDREPLENISHMENT = 4
    MANUFACTUREROUTOFSTOCK = 5
    NEWPRODUCT = 6
    NONREPLENISHABLE = 7
    NONSTOCKUPABLE = 8
    OBSOLETE = 9
    PLANNEDREPLENISHMENT = 10
End Enum
Public Enum TypeEnum
    VARIATION = 1
    PACKAGEHIERARCHY = 2
End Enum
''' <summary>
''' MAIN is 1, PT01 to PT08 are 2 to 9 (each PTnn is nn plus 1), and SWCH is 10.
''' </summary>
Public Enum VariantEnum
    MAIN = 1
    PT01 = 2
    PT02 = 3
    PT03 = 4
    PT04 = 5
    PT05 = 6
    PT06 = 7
    PT07 = 8
    PT08 = 9
    SWCH = 10
End Enum
Friend Delegate Function DataGetOnClickDelegate(ByVal str As String) As Integer
''' <summary>
''' Inside Symeren, an unqualified EventHandler resolves to this delegate, not System.EventHandler.
''' </summary>
Public Delegate Sub EventHandler(ByVal message As String)
End Namespace
