// Stand-in for the enumerations of the Infragistics.Win core (Infragistics WinForms controls): the values the own code names.
namespace Infragistics.Win
{
    public enum DefaultableBoolean { Default = 0, True = 1, False = 2 }

    public enum HAlign { Default = 0, Left = 1, Center = 2, Right = 3 }

    public enum UIElementBorderStyle { Default = 0, None = 1, Solid = 2, Dotted = 3, Etched = 4 }

    public enum Alpha { Default = 0, Opaque = 1, Transparent = 2, UseAlphaLevel = 3 }

    public enum GradientStyle { Default = 0, None = 1, Vertical = 2, Horizontal = 3 }

    public enum EmbeddableElementDisplayStyle { Default = 0, OfficeXP = 1 }

    public enum UIElementButtonStyle { Default = 0, Office2007RibbonButton = 1 }

    public enum AlphaBlendMode { Optimized = 0, Disabled = 1 }
}
