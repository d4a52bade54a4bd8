' Stand-in for Xceed Chart for WinForms (namespaces Xceed.Chart.GraphicsCore and Xceed.Chart.Utilities), which can't be had here.

Namespace Xceed.Chart.GraphicsCore

    Public Enum HorzAlign
        Left = 0
        Center = 1
        Right = 2
    End Enum

    Public Enum VertAlign
        Top = 0
        Center = 1
        Bottom = 2
    End Enum

    Public Enum LightScheme
        None = 0
    End Enum

    Public Enum RenderDevice
        GDIPlus = 0
        OpenGL = 1
    End Enum

    Public Enum ShadowType
        None = 0
        GaussianBlur = 1
    End Enum

End Namespace

Namespace Xceed.Chart.Utilities

    Public Enum ValueFormat
        [Default] = 0
        Number = 1
        Numeric = 2
        Currency = 3
        Percentage = 4
        Scientific = 5
        DateTime = 6
        Timestamp = 7
        Time = 8
        LongTime = 9
        TimeOfDay = 10
        Duration = 11
        Custom = 12
        CustomString = 13
    End Enum

End Namespace
