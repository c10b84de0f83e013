// Stand-in for the enums of Crownwood.DotNetMagic.Common (an outside UI control library that
// 004_Zennoza's menus, toolbars, status bars and tabs use). Only the values the program names;
// numbers that the designers write (CType(3, VisualStyle)) keep a member.
namespace Crownwood.DotNetMagic.Common
{
    /// <summary>Drawing style of a control; the stand-ins draw with the system look for all.</summary>
    public enum VisualStyle
    {
        IDE2005 = 0,
        Office2003 = 1,
        Office2007 = 2,
        Office2007Blue = 3
    }

    /// <summary>Direction in which a menu bar lays out its top-level commands.</summary>
    public enum LayoutDirection
    {
        Horizontal = 0
    }

    /// <summary>Edge of a toolbar button on which its text stands.</summary>
    public enum TextEdge
    {
        Bottom = 0,
        FarLine = 1
    }

    /// <summary>Behaviour of a toolbar button: a plain button or one that stays pushed.</summary>
    public enum ButtonStyle
    {
        Button = 0,
        PushButton = 1
    }
}
