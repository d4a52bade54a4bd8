''' <summary>
''' Where an HTML export puts its styles (output_html_options.styletype): 0 embedded in the page,
''' 1 written to the style file and linked, 2 linked to an existing style file.
''' </summary>
Friend Enum output_html_style_type As Short
    ENUM_STYLE_EMBEDDED = 0
    ENUM_STYLE_FILE = 1
    ENUM_STYLE_LINKED = 2
End Enum
