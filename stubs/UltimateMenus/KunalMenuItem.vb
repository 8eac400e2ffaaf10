' Replacement of the UltimateMenus library, not the real one: only the properties and enum
' members that frmMain's designer sets. The values are only stored; nothing is drawn with them.
Imports System.Drawing.Drawing2D

Namespace UltimateMenus

    ''' <summary>
    ''' Derives from the WinForms MenuItem and adds plain auto-properties whose enums each hold a
    ''' single member, so only that one style can be assigned; no drawing override exists, so
    ''' painting stays with the base MenuItem.
    ''' </summary>
    Public Class KunalMenuItem
        Inherits MenuItem

        Public Enum CheckedMenuStyles
            CheckedAndImageView
        End Enum

        Public Enum HighLightColorDrawStyle
            UseDefaultColorScheme
        End Enum

        Public Enum MenuBarFillStyles
            UseDefaultColorScheme
        End Enum

        Public Enum PreDefinedHighLightColors
            PredefinedMSOColorScheme
        End Enum

        Public Enum PreDefinedGrHighLightColors
            OrangeColors
        End Enum

        Public Enum PreDefinedSideBarGradientColors
            OrangeColors2
        End Enum

        Public Enum SideBarDrawStyle
            VS2005Style
        End Enum

        Public Property CheckedImageIndex As Integer
        Public Property CheckedMenuItemBackColor As Color
        Public Property CheckedMenuItemBorderColor As Color
        Public Property CheckedMenuItemDisabledBackColor As Color
        Public Property CheckedMenuItemIconShadowColor As Color
        Public Property CheckedMenuItemStyle As CheckedMenuStyles
        Public Property CheckedMenuItemTickMarkColor As Color
        Public Property FillMenuBarItem As Boolean
        Public Property HighLightForeColor As Color
        Public Property HighLightScheme As HighLightColorDrawStyle
        Public Property HiliteGradientColor1 As Color
        Public Property HiliteGradientColor2 As Color
        Public Property HiLiteGradientStyle As LinearGradientMode
        Public Property IconShadowColor As Color
        Public Property ImageIndex As Integer
        Public Property MakeCheckedMenuItemIconTransparent As Boolean
        Public Property MakeTransparentIcon As Boolean
        Public Property MenuBarItemBorderColor As Color
        Public Property MenuBarItemFillColor As Color
        Public Property MenuBarItemFillingStyle As MenuBarFillStyles
        Public Property MenuBarItemGradientColor1 As Color
        Public Property MenuBarItemGradientColor2 As Color
        Public Property MenuBarItemGradientStyle As LinearGradientMode
        Public Property PreDefinedHiLiteColors As PreDefinedHighLightColors
        Public Property PreDefinedHiLiteGradientColors As PreDefinedGrHighLightColors
        Public Property PreDefinedSideBarGradientColour As PreDefinedSideBarGradientColors
        Public Property ShowBorderAroundMenuBar As Boolean
        Public Property ShowHiliteOverSideBar As Boolean
        Public Property ShowShadowUnderMenuBar As Boolean
        Public Property SideBarGradientStyle As LinearGradientMode
        Public Property SideBarStyle As SideBarDrawStyle

    End Class

End Namespace
