' Holds twenty form skins as parallel arrays, one array per visual setting, plus one shared
' integer index that picks the current entry in every array at once. Callers choose a skin through
' CurrentDecorator, which stores the enum value as that index, and then call SetDecorator to copy
' each current setting onto a MyForm. All the read-only properties read the same index, so one
' assignment to CurrentDecorator switches them together. A form is not updated when the index
' changes, so SetDecorator has to be called again for each form.
Imports System.Windows.Forms
Imports PeldeNo
Imports System.Drawing

Module Skins

    ''' <summary>
    ''' Converts between the enum and the stored index with plain integer casts. The skin chosen is
    ''' therefore the entry at the enum member's declared position, not the number in its name:
    ''' Test2 is the twelfth member, so it becomes index 11.
    ''' </summary>
    Friend Property CurrentDecorator() As MyFormDecoratorSettings
        Get
            Return CType(Index, MyFormDecoratorSettings)
        End Get
        Set(ByVal value As MyFormDecoratorSettings)
            ' Stores the underlying integer without a range check. A value cast from outside 0 to
            ' 19 is kept as it is, and every getter below then throws IndexOutOfRangeException
            ' until a valid skin is set.
            Index = CInt(value)
        End Set
    End Property


    ''' <summary>
    ''' Every property in the module reads this one index, and it must stay within 0 to 19, the
    ''' bounds of each twenty-entry array. The default 0 selects the first entry, which
    ''' CurrentDecorator reports as Test1.
    ''' </summary>
    Private Index As Integer = 0

    ''' <summary>
    ''' Copies seventeen settings onto the given form, each read through a getter below and so from
    ''' the same Index. A null Form fails at the first assignment with NullReferenceException.
    ''' Example: after CurrentDecorator = Test2, Index is 11, so the form gets BackColor
    ''' 255,176,196,222, caption rounding 0, colors difference 1, MiddleCenter caption alignment,
    ''' caption shadow 2 and Copperplate Gothic Light 14.25 regular.
    ''' </summary>
    Friend Sub SetDecorator(ByVal Form As MyForm)
        Form.BackColor = BackColor
        Form.BackColorShadow = BackColorShadow
        Form.BorderColor = BorderColor
        Form.TextCaptionColor = TextCaptionColor
        Form.TextCaptionColorShadow = TextCaptionColorShadow
        Form.ForeColor = ForeColor
        Form.BorderStyle = BorderStyle
        Form.CaptionBorderRoundPercent = CaptionBorderRoundPercent
        Form.ColorsDifferencePercent = ColorsDifferencePercent
        Form.TextCaptionAlignment = TextCaptionAlignment
        Form.TextCaptionShadow = TextCaptionShadow
        Form.IsResizable = IsResizable
        Form.IsMoveable = IsMoveable
        Form.ShowClientBorder = ShowClientBorder
        Form.ShowCaptionBorder = ShowCaptionBorder
        Form.ShowTooltip = ShowTooltip
        ' The Font passed here is the instance stored in the array for this entry; the getter does
        ' not build a new one.
        Form.TextCaptionFont = TextCaptionFont
    End Sub

    ''' <summary>
    ''' Each array below holds one entry per skin, twenty in all, in the declared order of
    ''' MyFormDecoratorSettings. To add a skin, add an entry at the same position in every array and
    ''' a member at the same place in the enum, or the arrays fall out of step.
    ''' </summary>
    Private _BackColor() As Color =
        {Color.FromArgb(255, 255, 248, 220),
         Color.FromArgb(255, 192, 192, 192),
         Color.FromArgb(255, 255, 228, 181),
         Color.FromArgb(255, 255, 248, 220),
         Color.FromArgb(255, 51, 102, 153),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 255, 255, 255),
         Color.FromArgb(255, 105, 105, 105),
         Color.FromArgb(255, 34, 139, 34),
         Color.FromArgb(255, 153, 50, 204),
         Color.FromArgb(255, 216, 191, 216),
         Color.FromArgb(255, 176, 196, 222),
         Color.FromArgb(255, 255, 248, 220),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 230, 230, 250),
         Color.FromArgb(255, 70, 130, 180),
         Color.FromArgb(255, 144, 238, 144),
         Color.FromArgb(255, 176, 196, 222),
         Color.FromArgb(255, 173, 216, 230),
         Color.FromArgb(255, 255, 192, 192)}

    Private _BackColorShadow() As Color =
        {Color.FromArgb(255, 0, 0, 139),
         Color.FromArgb(255, 245, 245, 245),
         Color.FromArgb(255, 255, 165, 0),
         Color.FromArgb(255, 255, 248, 220),
         Color.FromArgb(255, 171, 172, 223),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 255, 255, 255),
         Color.FromArgb(255, 105, 105, 105),
         Color.FromArgb(255, 34, 139, 34),
         Color.FromArgb(255, 153, 50, 204),
         Color.FromArgb(255, 153, 50, 204),
         Color.FromArgb(255, 176, 196, 222),
         Color.FromArgb(255, 0, 0, 139),
         Color.FromArgb(255, 245, 245, 245),
         Color.FromArgb(255, 0, 0, 139),
         Color.FromArgb(255, 176, 196, 222),
         Color.FromArgb(255, 255, 255, 255),
         Color.FromArgb(255, 255, 255, 255),
         Color.FromArgb(255, 240, 248, 255),
         Color.FromArgb(255, 255, 250, 240)}


    ''' <summary>
    ''' Matches _BackColor entry for entry except at indices 0, 1, 14 and 15.
    ''' </summary>
    Private _BorderColor() As Color =
        {Color.FromArgb(255, 176, 196, 222),
         Color.FromArgb(255, 220, 220, 220),
         Color.FromArgb(255, 255, 228, 181),
         Color.FromArgb(255, 255, 248, 220),
         Color.FromArgb(255, 51, 102, 153),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 255, 255, 255),
         Color.FromArgb(255, 105, 105, 105),
         Color.FromArgb(255, 34, 139, 34),
         Color.FromArgb(255, 153, 50, 204),
         Color.FromArgb(255, 216, 191, 216),
         Color.FromArgb(255, 176, 196, 222),
         Color.FromArgb(255, 255, 248, 220),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 176, 196, 222),
         Color.FromArgb(255, 176, 196, 222),
         Color.FromArgb(255, 144, 238, 144),
         Color.FromArgb(255, 176, 196, 222),
         Color.FromArgb(255, 173, 216, 230),
         Color.FromArgb(255, 255, 192, 192)}

    Private _TextCaptionColor() As Color =
        {Color.FromArgb(255, 0, 0, 128),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 255, 255, 192),
         Color.FromArgb(255, 255, 140, 0),
         Color.FromArgb(255, 171, 172, 223),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 255, 255, 255),
         Color.FromArgb(255, 128, 128, 128),
         Color.FromArgb(255, 34, 139, 34),
         Color.FromArgb(255, 153, 50, 204),
         Color.FromArgb(255, 153, 50, 204),
         Color.FromArgb(255, 0, 0, 128),
         Color.FromArgb(255, 0, 0, 128),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 0, 0, 128),
         Color.FromArgb(255, 0, 0, 128),
         Color.FromArgb(255, 255, 255, 0),
         Color.FromArgb(255, 255, 255, 255),
         Color.FromArgb(255, 255, 255, 255),
         Color.FromArgb(255, 255, 255, 255)}

    Private _TextCaptionColorShadow() As Color =
        {Color.FromArgb(255, 176, 196, 222),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 255, 128, 0),
         Color.FromArgb(255, 255, 248, 220),
         Color.FromArgb(255, 51, 102, 153),
         Color.FromArgb(255, 211, 211, 211),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 245, 245, 245),
         Color.FromArgb(255, 245, 245, 245),
         Color.FromArgb(255, 245, 245, 245),
         Color.FromArgb(255, 245, 245, 245),
         Color.FromArgb(255, 240, 248, 255),
         Color.FromArgb(255, 176, 196, 222),
         Color.FromArgb(255, 211, 211, 211),
         Color.FromArgb(255, 176, 196, 222),
         Color.FromArgb(255, 240, 248, 255),
         Color.FromArgb(255, 34, 139, 34),
         Color.FromArgb(255, 70, 130, 180),
         Color.FromArgb(255, 70, 130, 180),
         Color.FromArgb(255, 70, 130, 180)}

    ''' <summary>
    ''' All twenty entries are opaque black, so ForeColor is the same for every skin.
    ''' </summary>
    Private _ForeColor() As Color =
        {Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 0, 0, 0),
         Color.FromArgb(255, 0, 0, 0)}

    ''' <summary>
    ''' Every entry is RaisedOuter except index 1 (Bump), index 2 (SunkenOuter), index 3 (Flat) and
    ''' indices 16 to 19 (SunkenOuter).
    ''' </summary>
    Private _BorderStyle() As Border3DStyle =
        {Border3DStyle.RaisedOuter,
         Border3DStyle.Bump,
         Border3DStyle.SunkenOuter,
         Border3DStyle.Flat,
         Border3DStyle.RaisedOuter,
         Border3DStyle.RaisedOuter,
         Border3DStyle.RaisedOuter,
         Border3DStyle.RaisedOuter,
         Border3DStyle.RaisedOuter,
         Border3DStyle.RaisedOuter,
         Border3DStyle.RaisedOuter,
         Border3DStyle.RaisedOuter,
         Border3DStyle.RaisedOuter,
         Border3DStyle.RaisedOuter,
         Border3DStyle.RaisedOuter,
         Border3DStyle.RaisedOuter,
         Border3DStyle.SunkenOuter,
         Border3DStyle.SunkenOuter,
         Border3DStyle.SunkenOuter,
         Border3DStyle.SunkenOuter}

    ''' <summary>
    ''' Integer literals are converted to Percent at initialisation. Index 15, the Test5 skin, has
    ''' the largest value, 10.
    ''' </summary>
    Private _CaptionBorderRoundPercent() As Percent =
        {2, 5, 3, 2, 3, 3, 0, 2, 2, 2, 0, 0, 0, 3, 5, 10, 0, 3, 3, 3}

    ''' <summary>
    ''' Values run from 0 to 3 and are converted to Percent the same way; only index 1 uses 3.
    ''' </summary>
    Private _ColorsDifferencePercent() As Percent =
        {1, 3, 0, 1, 0, 1, 1, 1, 1, 1, 1, 1, 0, 0, 0, 0, 0, 0, 0, 1}

    ''' <summary>
    ''' Only two alignments occur: MiddleLeft at indices 1, 7, 8, 9, 10 and 12, and MiddleCenter
    ''' everywhere else.
    ''' </summary>
    Private _TextCaptionAlignment() As ContentAlignment =
        {ContentAlignment.MiddleCenter,
         ContentAlignment.MiddleLeft,
         ContentAlignment.MiddleCenter,
         ContentAlignment.MiddleCenter,
         ContentAlignment.MiddleCenter,
         ContentAlignment.MiddleCenter,
         ContentAlignment.MiddleCenter,
         ContentAlignment.MiddleLeft,
         ContentAlignment.MiddleLeft,
         ContentAlignment.MiddleLeft,
         ContentAlignment.MiddleLeft,
         ContentAlignment.MiddleCenter,
         ContentAlignment.MiddleLeft,
         ContentAlignment.MiddleCenter,
         ContentAlignment.MiddleCenter,
         ContentAlignment.MiddleCenter,
         ContentAlignment.MiddleCenter,
         ContentAlignment.MiddleCenter,
         ContentAlignment.MiddleCenter,
         ContentAlignment.MiddleCenter}

    ''' <summary>
    ''' Integer literals from 0 to 3 are converted to Shadow; only index 1, the Test10 skin, uses 0.
    ''' </summary>
    Private _TextCaptionShadow() As Shadow =
        {3, 0, 2, 2, 1, 2, 1, 2, 2, 2, 2, 2, 3, 2, 3, 3, 2, 3, 3, 3}

    ''' <summary>
    ''' The 1 and 0 literals convert to True and False. Indices 3, 17, 18 and 19 give False.
    ''' </summary>
    Private _IsResizable() As Boolean =
        {1, 1, 1, 0, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 0, 0, 0}

    ''' <summary>
    ''' False only at indices 3 and 17, so Test12 and Test7 are the only skins where IsResizable and
    ''' IsMoveable are both False.
    ''' </summary>
    Private _IsMoveable() As Boolean =
        {1, 1, 1, 0, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 1, 0, 1, 1}

    ''' <summary>
    ''' Holds the same values as _ShowCaptionBorder, entry for entry, with False at indices 7, 9, 12
    ''' and 19.
    ''' </summary>
    Private _ShowClientBorder() As Boolean =
        {1, 1, 1, 1, 1, 1, 1, 0, 1, 0, 1, 1, 0, 1, 1, 1, 1, 1, 1, 0}

    Private _ShowCaptionBorder() As Boolean =
        {1, 1, 1, 1, 1, 1, 1, 0, 1, 0, 1, 1, 0, 1, 1, 1, 1, 1, 1, 0}

    ''' <summary>
    ''' False at indices 7 to 10, 12 and 19.
    ''' </summary>
    Private _ShowTooltip() As Boolean =
        {1, 1, 1, 1, 1, 1, 1, 0, 0, 0, 0, 1, 0, 1, 1, 1, 1, 1, 1, 0}

    ''' <summary>
    ''' All twenty Font objects are created together when the module's fields are initialised, and
    ''' nothing here disposes them. Sizes are in points, the unit this Font constructor uses by
    ''' default.
    ''' </summary>
    Private _TextCaptionFont() As Font =
        {New Font("Copperplate Gothic Light", 14.25, FontStyle.Regular),
         New Font("Arial", 20.25, FontStyle.Regular),
         New Font("Vivaldi", 27.75, FontStyle.Italic),
         New Font("Digital dream Fat", 12, FontStyle.Regular),
         New Font("Copperplate Gothic Light", 14.25, FontStyle.Bold),
         New Font("Copperplate Gothic Light", 14.25, FontStyle.Bold),
         New Font("Arial", 14.25, FontStyle.Bold),
         New Font("Tahoma", 14.25, FontStyle.Bold),
         New Font("Tahoma", 14.25, FontStyle.Bold),
         New Font("Tahoma", 14.25, FontStyle.Bold),
         New Font("Tahoma", 14.25, FontStyle.Bold),
         New Font("Copperplate Gothic Light", 14.25, FontStyle.Regular),
         New Font("Copperplate Gothic Light", 14.25, FontStyle.Regular),
         New Font("Copperplate Gothic Light", 14.25, FontStyle.Bold),
         New Font("Consolas", 20.25, FontStyle.Bold Or FontStyle.Italic),
         New Font("Copperplate Gothic Light", 14.25, FontStyle.Regular),
         New Font("LotsOfDotz", 11.25, FontStyle.Regular),
         New Font("Verdana", 15.75, FontStyle.Bold Or FontStyle.Italic),
         New Font("Verdana", 15.75, FontStyle.Bold Or FontStyle.Italic),
         New Font("Verdana", 15.75, FontStyle.Bold Or FontStyle.Italic)}

    ''' <summary>
    ''' Each getter indexes its array with the shared Index at the moment it is read, so it always
    ''' reflects the latest CurrentDecorator assignment.
    ''' </summary>
    Friend ReadOnly Property BackColor() As Color
        Get
            Return _BackColor(Index)
        End Get
    End Property

    Friend ReadOnly Property BackColorShadow() As Color
        Get
            Return _BackColorShadow(Index)
        End Get
    End Property

    Friend ReadOnly Property BorderColor() As Color
        Get
            Return _BorderColor(Index)
        End Get
    End Property

    Friend ReadOnly Property TextCaptionColor() As Color
        Get
            Return _TextCaptionColor(Index)
        End Get
    End Property

    Friend ReadOnly Property TextCaptionColorShadow() As Color
        Get
            Return _TextCaptionColorShadow(Index)
        End Get
    End Property

    Friend ReadOnly Property ForeColor() As Color
        Get
            Return _ForeColor(Index)
        End Get
    End Property

    Friend ReadOnly Property BorderStyle() As Border3DStyle
        Get
            Return _BorderStyle(Index)
        End Get
    End Property

    ''' <summary>
    ''' Returns the Percent already converted at initialisation; for Test5, index 15, that is 10.
    ''' </summary>
    Friend ReadOnly Property CaptionBorderRoundPercent() As Percent
        Get
            Return _CaptionBorderRoundPercent(Index)
        End Get
    End Property

    Friend ReadOnly Property ColorsDifferencePercent() As Percent
        Get
            Return _ColorsDifferencePercent(Index)
        End Get
    End Property

    Friend ReadOnly Property TextCaptionAlignment() As ContentAlignment
        Get
            Return _TextCaptionAlignment(Index)
        End Get
    End Property

    Friend ReadOnly Property TextCaptionShadow() As Shadow
        Get
            Return _TextCaptionShadow(Index)
        End Get
    End Property

    Friend ReadOnly Property IsResizable() As Boolean
        Get
            Return _IsResizable(Index)
        End Get
    End Property

    Friend ReadOnly Property IsMoveable() As Boolean
        Get
            Return _IsMoveable(Index)
        End Get
    End Property

    Friend ReadOnly Property ShowClientBorder() As Boolean
        Get
            Return _ShowClientBorder(Index)
        End Get
    End Property

    Friend ReadOnly Property ShowCaptionBorder() As Boolean
        Get
            Return _ShowCaptionBorder(Index)
        End Get
    End Property

    Friend ReadOnly Property ShowTooltip() As Boolean
        Get
            Return _ShowTooltip(Index)
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored instance rather than a copy, so every caller that reads the same entry
    ''' gets the same Font object.
    ''' </summary>
    Friend ReadOnly Property TextCaptionFont() As Font
        Get
            Return _TextCaptionFont(Index)
        End Get
    End Property

End Module

''' <summary>
''' Each member's integer value, and so the array position it selects, comes from member order, not
''' from the number in its name. The names run Test1, Test10 to Test19, Test2, Test20, then Test3 to
''' Test9, giving Test1 = 0, Test2 = 11 and Test9 = 19.
''' </summary>
Friend Enum MyFormDecoratorSettings
    Test1
    Test10
    Test11
    Test12
    Test13
    Test14
    Test15
    Test16
    Test17
    Test18
    Test19
    ''' <summary>
    ''' Twelfth member, value 11, selecting entry 11 of every array.
    ''' </summary>
    Test2
    Test20
    Test3
    Test4
    Test5
    Test6
    Test7
    Test8
    ''' <summary>
    ''' Last member, value 19, the highest index the arrays accept.
    ''' </summary>
    Test9
End Enum
