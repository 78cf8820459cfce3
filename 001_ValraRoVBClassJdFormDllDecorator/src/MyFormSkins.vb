' Holds one row of form-decoration settings per skin: colors, border style, caption font,
' alignment, shadow and behavior flags. Each row lives in parallel arrays, and a read-only
' property exposes each array. Every property indexes its array with one shared private Index, so
' assigning CurrentDecorator switches all tables together. Each array must keep twelve entries in
' the enum's declaration order, because the enum member's integer value is the only link between a
' skin name and its row.
Imports PeldeNo
Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Members take the implicit values 0 through 11 in listed order, not in numeric-name order: Test1
''' = 0, Test10 = 1, Test12 = 3, Test2 = 4, Test9 = 11. Reordering or inserting a member shifts
''' which row every property reads.
''' </summary>
Friend Enum MyFormDecoratorSettings
    [Test1]
    [Test10]
    [Test11]
    [Test12]
    Test2
    Test3
    Test4
    Test5
    Test6
    Test7
    Test8
    Test9
End Enum

Module Skins

''' <summary>
''' Starts at 0, so the Test1 row is active until CurrentDecorator is assigned.
''' </summary>
Private Index As Integer = 0
''' <summary>
''' Neither accessor checks the range. CType from Integer to this enum accepts any value, so storing
''' CType(12, MyFormDecoratorSettings) succeeds, and every getter below then throws
''' IndexOutOfRangeException on its array.
''' </summary>
Friend Property CurrentDecorator() As MyFormDecoratorSettings
    Get
        Return CType(Index, MyFormDecoratorSettings)
    End Get
    Set(ByVal value As MyFormDecoratorSettings)
        Index = CInt(value)
    End Set
End Property

''' <summary>
''' Worked example: CurrentDecorator = Test10 gives Index 1. BackColor then returns
''' ARGB(255,192,192,192), BorderStyle returns Bump, TextCaptionAlignment returns MiddleLeft and
''' TextCaptionShadow returns Shadow.Zero.
''' </summary>
Friend ReadOnly Property BackColor() As Color
    Get
        Return _BackColor(Index)
    End Get
End Property
''' <summary>
''' Row positions follow the enum values, so row 0 is Test1 and row 4 is Test2. Every color in these
''' tables has alpha 255, so all are fully opaque.
''' </summary>
Private _BackColor() As Color =  _
    NEW Color() {Color.FromArgb(255, 255, 248, 220), _
    Color.FromArgb(255, 192, 192, 192), _
    Color.FromArgb(255, 255, 228, 181), _
    Color.FromArgb(255, 255, 248, 220), _
    Color.FromArgb(255, 176, 196, 222), _
    Color.FromArgb(255, 0, 0, 0), _
    Color.FromArgb(255, 230, 230, 250), _
    Color.FromArgb(255, 70, 130, 180), _
    Color.FromArgb(255, 144, 238, 144), _
    Color.FromArgb(255, 176, 196, 222), _
    Color.FromArgb(255, 173, 216, 230), _
    Color.FromArgb(255, 255, 192, 192)}


Friend ReadOnly Property BackColorShadow() As Color
    Get
        Return _BackColorShadow(Index)
    End Get
End Property
Private _BackColorShadow() As Color = _
NEW Color() {Color.FromArgb(255, 0, 0, 139), _
Color.FromArgb(255, 245, 245, 245), _
Color.FromArgb(255, 255, 165, 0), _
Color.FromArgb(255, 255, 248, 220), _
Color.FromArgb(255, 176, 196, 222), _
Color.FromArgb(255, 0, 0, 0), _
Color.FromArgb(255, 0, 0, 139), _
Color.FromArgb(255, 176, 196, 222), _
Color.FromArgb(255, 255, 255, 255), _
Color.FromArgb(255, 255, 255, 255), _
Color.FromArgb(255, 240, 248, 255), _
Color.FromArgb(255, 255, 255, 255)}

Friend ReadOnly Property BorderColor() As Color
    Get
        Return _BorderColor(Index)
    End Get
End Property
Private _BorderColor() As Color = _
NEW Color() {Color.FromArgb(255, 176, 196, 222), _
Color.FromArgb(255, 220, 220, 220), _
Color.FromArgb(255, 255, 228, 181), _
Color.FromArgb(255, 255, 248, 220), _
Color.FromArgb(255, 176, 196, 222), _
Color.FromArgb(255, 0, 0, 0), _
Color.FromArgb(255, 176, 196, 222), _
Color.FromArgb(255, 176, 196, 222), _
Color.FromArgb(255, 144, 238, 144), _
Color.FromArgb(255, 176, 196, 222), _
Color.FromArgb(255, 173, 216, 230), _
Color.FromArgb(255, 255, 192, 192)}

Friend ReadOnly Property TextCaptionColor() As Color
    Get
        Return _TextCaptionColor(Index)
    End Get
End Property
Private _TextCaptionColor() As Color = _
NEW Color() {Color.FromArgb(255, 0, 0, 128), _
Color.FromArgb(255, 0, 0, 0), _
Color.FromArgb(255, 255, 255, 192), _
Color.FromArgb(255, 255, 140, 0), _
Color.FromArgb(255, 0, 0, 128), _
Color.FromArgb(255, 0, 0, 128), _
Color.FromArgb(255, 0, 0, 128), _
Color.FromArgb(255, 0, 0, 128), _
Color.FromArgb(255, 255, 255, 0), _
Color.FromArgb(255, 255, 255, 255), _
Color.FromArgb(255, 255, 255, 255), _
Color.FromArgb(255, 255, 255, 255)}

Friend ReadOnly Property TextCaptionColorShadow() As Color
    Get

        Return _TextCaptionColorShadow(Index)
    End Get
End Property
Private _TextCaptionColorShadow() As Color = _
  NEW Color() {Color.FromArgb(255, 176, 196, 222), _
Color.FromArgb(255, 0, 0, 0), _
Color.FromArgb(255, 255, 128, 0), _
Color.FromArgb(255, 255, 248, 220), _
Color.FromArgb(255, 240, 248, 255), _
Color.FromArgb(255, 240, 248, 255), _
Color.FromArgb(255, 176, 196, 222), _
Color.FromArgb(255, 240, 248, 255), _
Color.FromArgb(255, 34, 139, 34), _
Color.FromArgb(255, 70, 130, 180), _
Color.FromArgb(255, 70, 130, 180), _
Color.FromArgb(255, 70, 130, 180)}

Friend ReadOnly Property ForeColor() As Color
    Get
        Return _ForeColor(Index)
    End Get
End Property
''' <summary>
''' Every row is black, so ForeColor stays the same whichever skin is selected.
''' </summary>
Private _ForeColor() As Color = _
NEW Color() {Color.FromArgb(255, 0, 0, 0), _
Color.FromArgb(255, 0, 0, 0), _
Color.FromArgb(255, 0, 0, 0), _
Color.FromArgb(255, 0, 0, 0), _
Color.FromArgb(255, 0, 0, 0), _
Color.FromArgb(255, 0, 0, 0), _
Color.FromArgb(255, 0, 0, 0), _
Color.FromArgb(255, 0, 0, 0), _
Color.FromArgb(255, 0, 0, 0), _
Color.FromArgb(255, 0, 0, 0), _
Color.FromArgb(255, 0, 0, 0), _
Color.FromArgb(255, 0, 0, 0)}

Friend ReadOnly Property BorderStyle() As Border3DStyle
    Get
        Return _BorderStyle(Index)
    End Get
End Property
Private _BorderStyle() As Border3DStyle =  _
   New Border3DStyle() { _
   Border3DStyle.RaisedOuter, _
   Border3DStyle.Bump, _
   Border3DStyle.SunkenOuter, _
   Border3DStyle.Flat, _
   Border3DStyle.RaisedOuter, _
   Border3DStyle.RaisedOuter, _
   Border3DStyle.RaisedOuter, _
   Border3DStyle.RaisedOuter, _
   Border3DStyle.SunkenOuter, _
   Border3DStyle.SunkenOuter, _
   Border3DStyle.SunkenOuter, _
   Border3DStyle.SunkenOuter}

Friend ReadOnly Property CaptionBorderRoundPercent() As Percent
    Get
        Return _CaptionBorderRoundPercent(Index)
    End Get
End Property
''' <summary>
''' Entries are members of the Percent type from the imported PeldeNo namespace; only the order of
''' rows matters here.
''' </summary>
Private _CaptionBorderRoundPercent() As Percent =  _
NEW Percent() { _
Percent.Ten, _
Percent.Five, _
Percent.Three, _
Percent.Two, _
Percent.Zero, _
Percent.Zero, _
Percent.Five, _
Percent.Ten, _
Percent.Zero, _
Percent.Three, _
Percent.Three, _
Percent.Three}

Friend ReadOnly Property TextCaptionAlignment() As ContentAlignment
    Get
        Return _TextCaptionAlignment(Index)
    End Get
End Property
''' <summary>
''' Only row 1 (Test10) differs from MiddleCenter, using MiddleLeft.
''' </summary>
Private _TextCaptionAlignment() As ContentAlignment =  _
 NEW ContentAlignment() { _
 ContentAlignment.MiddleCenter, _
 ContentAlignment.MiddleLeft, _
 ContentAlignment.MiddleCenter, _
 ContentAlignment.MiddleCenter, _
 ContentAlignment.MiddleCenter, _
 ContentAlignment.MiddleCenter, _
 ContentAlignment.MiddleCenter, _
 ContentAlignment.MiddleCenter, _
 ContentAlignment.MiddleCenter, _
ContentAlignment.MiddleCenter, _
ContentAlignment.MiddleCenter, _
ContentAlignment.MiddleCenter}


Friend ReadOnly Property TextCaptionShadow() As Shadow
    Get
        Return _TextCaptionShadow(Index)
    End Get
End Property
''' <summary>
''' Row 1 (Test10) is the only row using Shadow.Zero; rows 2, 3, 4 and 8 use Shadow.Two.
''' </summary>
Private _TextCaptionShadow() As Shadow =  _
 NEW Shadow() {Shadow.Three, _
Shadow.Zero, _
Shadow.Two, _
Shadow.Two, _
Shadow.Two, _
Shadow.Three, _
Shadow.Three, _
Shadow.Three, _
Shadow.Two, _
Shadow.Three, _
Shadow.Three, _
Shadow.Three}

Friend ReadOnly Property IsResizable() As Boolean
    Get
        Return _IsResizable(Index)
    End Get
End Property
''' <summary>
''' False at rows 3, 9, 10 and 11, which are Test12, Test7, Test8 and Test9.
''' </summary>
Private _IsResizable() As Boolean =  _
 NEW Boolean() {True, _
True, _
True, _
False, _
True, _
True, _
True, _
True, _
True, _
False, _
False, _
False}

Friend ReadOnly Property IsMoveable() As Boolean
    Get
        Return _IsMoveable(Index)
    End Get
End Property
''' <summary>
''' False only at rows 3 and 9 (Test12 and Test7), so Test8 and Test9 can be moved but not resized.
''' </summary>
Private _IsMoveable() As Boolean =  _
 NEW Boolean() {True, _
True, _
True, _
False, _
True, _
True, _
True, _
True, _
True, _
False, _
True, _
True}

Friend ReadOnly Property ShowClientBorder() As Boolean
    Get
        Return _ShowClientBorder(Index)
    End Get
End Property
''' <summary>
''' All twelve entries are True, as in the caption-border and tooltip tables, so these three flags
''' do not currently tell skins apart.
''' </summary>
Private _ShowClientBorder() As Boolean =  _
 NEW Boolean() {True, _
True, _
True, _
True, _
True, _
True, _
True, _
True, _
True, _
True, _
True, _
True}


Friend ReadOnly Property ShowCaptionBorder() As Boolean
    Get
        Return _ShowCaptionBorder(Index)
    End Get
End Property
Private _ShowCaptionBorder() As Boolean =  _
 NEW Boolean() {True, _
True, _
True, _
True, _
True, _
True, _
True, _
True, _
True, _
True, _
True, _
True}


Friend ReadOnly Property ShowTooltip() As Boolean
    Get
        Return _ShowTooltip(Index)
    End Get
End Property
Private _ShowTooltip() As Boolean =  _
 NEW Boolean() {True, _
True, _
True, _
True, _
True, _
True, _
True, _
True, _
True, _
True, _
True, _
True}

''' <summary>
''' Returns the same Font instance on every call for a given skin, created once with the module;
''' ownership stays with this table, so callers share it rather than receiving their own copy.
''' </summary>
Friend ReadOnly Property TextCaptionFont() As Font
    Get
        Return _TextCaptionFont(Index)
    End Get
End Property
''' <summary>
''' FontStyle.Regular is zero, so Regular Or Italic Or Bold is the same style as Italic Or Bold. All
''' twelve fonts are built during module initialization, together with the other tables, before any
''' property is first read.
''' </summary>
Private _TextCaptionFont() As Font =  _
NEW Font() {New Font("Copperplate Gothic Light", 14.25F, FontStyle.Regular), _
New Font("Arial", 20.25F, FontStyle.Regular), _
New Font("Vivaldi", 27.75F, FontStyle.Italic), _
New Font("Digital dream Fat", 12.0F, FontStyle.Regular), _
New Font("Copperplate Gothic Light", 14.25F, FontStyle.Regular), _
New Font("Copperplate Gothic Light", 20.25F, FontStyle.Regular), _
New Font("Consolas", 20.25F, FontStyle.Regular Or FontStyle.Italic Or FontStyle.Bold), _
New Font("Copperplate Gothic Light", 14.25F, FontStyle.Regular), _
New Font("LotsOfDotz", 11.25F, FontStyle.Regular), _
New Font("Verdana", 15.75F, FontStyle.Regular Or FontStyle.Italic Or FontStyle.Bold), _
New Font("Verdana", 15.75F, FontStyle.Regular Or FontStyle.Italic Or FontStyle.Bold), _
New Font("Verdana", 15.75F, FontStyle.Regular Or FontStyle.Italic Or FontStyle.Bold)}
End Module
