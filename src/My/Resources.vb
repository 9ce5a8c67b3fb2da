' The project's own resources (My.Resources): the toolbar images that the control reads, from My\Resources.resx.
' Each image there is a blank placeholder of the size its name says.
Namespace My.Resources

    ''' <summary>
    ''' Members of a Visual Basic module are shared, so callers reach each image as
    ''' My.Resources.Name. This attribute only hides the module name from IntelliSense and does not
    ''' change how the members are found.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        ''' <summary>
        ''' Holds the single ResourceManager for the module. It stays Nothing until ResourceManager
        ''' is first read, and every later read returns this same instance.
        ''' </summary>
        Private resourceMan As Global.System.Resources.ResourceManager

        ''' <summary>
        ''' GetBitmap, and so every image property, goes through this getter. The manager is
        ''' therefore built on the first image request rather than when the assembly loads.
        ''' </summary>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    ' The base name must equal the manifest name of the embedded resources in the
                    ' assembly that holds this module. The constructor does not open the
                    ' resources, so a mismatch shows up as MissingManifestResourceException on the
                    ' first lookup rather than here.
                    resourceMan = New Global.System.Resources.ResourceManager("OPCTrendControl.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' Looks the key up in the current UI culture and falls back to the neutral resources. A
        ''' key with no entry makes GetObject return Nothing, and CType passes Nothing through, so
        ''' the property also returns Nothing. An entry that exists but is not a Bitmap throws
        ''' InvalidCastException instead.
        ''' </summary>
        Private Function GetBitmap(ByVal name As String) As Global.System.Drawing.Bitmap
            Return CType(ResourceManager.GetObject(name), Global.System.Drawing.Bitmap)
        End Function

        ''' <summary>
        ''' Each getter repeats the lookup on every read. The key string is the only link to the
        ''' .resx entry, and IgnoreCase is left False, so the match is case-sensitive and a key must
        ''' be renamed here and in the resource file together.
        ''' </summary>
        Friend ReadOnly Property DB16() As Global.System.Drawing.Bitmap
            Get
                ' For example, the first read of DB16 creates the manager, calls GetObject("DB16")
                ' and returns the Bitmap stored under that key; a second read reuses the manager
                ' and looks the key up again.
                Return GetBitmap("DB16")
            End Get
        End Property

        Friend ReadOnly Property DB32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("DB32")
            End Get
        End Property

        Friend ReadOnly Property DB48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("DB48")
            End Get
        End Property

        Friend ReadOnly Property DB64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("DB64")
            End Get
        End Property

        ''' <summary>
        ''' The DataCursor keys follow the same pattern of one property per size, with the size as
        ''' the key's suffix.
        ''' </summary>
        Friend ReadOnly Property DataCursor16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("DataCursor16")
            End Get
        End Property

        Friend ReadOnly Property DataCursor32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("DataCursor32")
            End Get
        End Property

        Friend ReadOnly Property DataCursor48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("DataCursor48")
            End Get
        End Property

        Friend ReadOnly Property DataCursor64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("DataCursor64")
            End Get
        End Property

        ''' <summary>
        ''' The key keeps the lower-case z of its entry, so a lookup of "DataZoom16" would find
        ''' nothing and return Nothing.
        ''' </summary>
        Friend ReadOnly Property Datazoom16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Datazoom16")
            End Get
        End Property

        Friend ReadOnly Property Datazoom32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Datazoom32")
            End Get
        End Property

        Friend ReadOnly Property Datazoom48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Datazoom48")
            End Get
        End Property

        Friend ReadOnly Property Datazoom64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Datazoom64")
            End Get
        End Property

        ''' <summary>
        ''' The key is spelled exactly as in the resource file. Changing the spelling here alone
        ''' would make the property return Nothing.
        ''' </summary>
        Friend ReadOnly Property Orthagonal16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Orthagonal16")
            End Get
        End Property

        Friend ReadOnly Property Orthagonal32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Orthagonal32")
            End Get
        End Property

        Friend ReadOnly Property Orthagonal48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Orthagonal48")
            End Get
        End Property

        Friend ReadOnly Property Orthagonal64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Orthagonal64")
            End Get
        End Property

        Friend ReadOnly Property Perspective16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Perspective16")
            End Get
        End Property

        Friend ReadOnly Property Perspective32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Perspective32")
            End Get
        End Property

        Friend ReadOnly Property Perspective48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Perspective48")
            End Get
        End Property

        Friend ReadOnly Property Perspective64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Perspective64")
            End Get
        End Property

        ''' <summary>
        ''' The Unzoom keys, like the others, differ only in their size suffix, so a caller picks a
        ''' size by choosing the property.
        ''' </summary>
        Friend ReadOnly Property Unzoom16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Unzoom16")
            End Get
        End Property

        Friend ReadOnly Property Unzoom32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Unzoom32")
            End Get
        End Property

        Friend ReadOnly Property Unzoom48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Unzoom48")
            End Get
        End Property

        Friend ReadOnly Property Unzoom64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("Unzoom64")
            End Get
        End Property

        ''' <summary>
        ''' These keys put an underscore before the size, unlike most others, and must keep it to
        ''' match their entries.
        ''' </summary>
        Friend ReadOnly Property View2D_16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("View2D_16")
            End Get
        End Property

        Friend ReadOnly Property View2D_32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("View2D_32")
            End Get
        End Property

        Friend ReadOnly Property View2D_48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("View2D_48")
            End Get
        End Property

        Friend ReadOnly Property View2D_64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("View2D_64")
            End Get
        End Property

        ''' <summary>
        ''' From here the keys are lower-case or mixed with underscores, and each property name
        ''' repeats its key character for character.
        ''' </summary>
        Friend ReadOnly Property button_green16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("button_green16")
            End Get
        End Property

        Friend ReadOnly Property button_green32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("button_green32")
            End Get
        End Property

        Friend ReadOnly Property button_green48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("button_green48")
            End Get
        End Property

        Friend ReadOnly Property button_green64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("button_green64")
            End Get
        End Property

        Friend ReadOnly Property button_red16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("button_red16")
            End Get
        End Property

        Friend ReadOnly Property button_red32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("button_red32")
            End Get
        End Property

        Friend ReadOnly Property button_red48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("button_red48")
            End Get
        End Property

        Friend ReadOnly Property button_red64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("button_red64")
            End Get
        End Property

        Friend ReadOnly Property delete16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("delete16")
            End Get
        End Property

        Friend ReadOnly Property delete32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("delete32")
            End Get
        End Property

        Friend ReadOnly Property delete48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("delete48")
            End Get
        End Property

        Friend ReadOnly Property delete64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("delete64")
            End Get
        End Property

        ''' <summary>
        ''' "delete641" is looked up under its own key, separate from "delete64", so the two
        ''' properties can return different images.
        ''' </summary>
        Friend ReadOnly Property delete641() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("delete641")
            End Get
        End Property

        Friend ReadOnly Property edit16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("edit16")
            End Get
        End Property

        Friend ReadOnly Property edit32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("edit32")
            End Get
        End Property

        Friend ReadOnly Property edit48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("edit48")
            End Get
        End Property

        Friend ReadOnly Property edit64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("edit64")
            End Get
        End Property

        Friend ReadOnly Property folderblue16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("folderblue16")
            End Get
        End Property

        Friend ReadOnly Property folderblue32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("folderblue32")
            End Get
        End Property

        Friend ReadOnly Property folderblue48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("folderblue48")
            End Get
        End Property

        Friend ReadOnly Property folderblue64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("folderblue64")
            End Get
        End Property

        ''' <summary>
        ''' Every light_on size is a separate entry; replacing one size in the resource file leaves
        ''' the others unchanged.
        ''' </summary>
        Friend ReadOnly Property light_on16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("light_on16")
            End Get
        End Property

        Friend ReadOnly Property light_on32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("light_on32")
            End Get
        End Property

        Friend ReadOnly Property light_on48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("light_on48")
            End Get
        End Property

        Friend ReadOnly Property light_on64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("light_on64")
            End Get
        End Property

        ''' <summary>
        ''' The play_fw and play_rev sets are independent keys, each with four sizes.
        ''' </summary>
        Friend ReadOnly Property play_fw16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("play_fw16")
            End Get
        End Property

        Friend ReadOnly Property play_fw32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("play_fw32")
            End Get
        End Property

        Friend ReadOnly Property play_fw48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("play_fw48")
            End Get
        End Property

        Friend ReadOnly Property play_fw64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("play_fw64")
            End Get
        End Property

        Friend ReadOnly Property play_rev16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("play_rev16")
            End Get
        End Property

        Friend ReadOnly Property play_rev32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("play_rev32")
            End Get
        End Property

        Friend ReadOnly Property play_rev48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("play_rev48")
            End Get
        End Property

        Friend ReadOnly Property play_rev64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("play_rev64")
            End Get
        End Property

        Friend ReadOnly Property print16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("print16")
            End Get
        End Property

        Friend ReadOnly Property print32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("print32")
            End Get
        End Property

        Friend ReadOnly Property print48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("print48")
            End Get
        End Property

        Friend ReadOnly Property print64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("print64")
            End Get
        End Property

        Friend ReadOnly Property refresh16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("refresh16")
            End Get
        End Property

        Friend ReadOnly Property refresh32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("refresh32")
            End Get
        End Property

        Friend ReadOnly Property refresh48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("refresh48")
            End Get
        End Property

        Friend ReadOnly Property refresh64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("refresh64")
            End Get
        End Property

        Friend ReadOnly Property reload16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("reload16")
            End Get
        End Property

        Friend ReadOnly Property reload32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("reload32")
            End Get
        End Property

        Friend ReadOnly Property reload48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("reload48")
            End Get
        End Property

        Friend ReadOnly Property reload64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("reload64")
            End Get
        End Property

        ''' <summary>
        ''' The savealt and savecopy sets are separate keys, each read through GetBitmap like the
        ''' rest.
        ''' </summary>
        Friend ReadOnly Property savealt16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("savealt16")
            End Get
        End Property

        Friend ReadOnly Property savealt32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("savealt32")
            End Get
        End Property

        Friend ReadOnly Property savealt48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("savealt48")
            End Get
        End Property

        Friend ReadOnly Property savealt64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("savealt64")
            End Get
        End Property

        Friend ReadOnly Property savecopy16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("savecopy16")
            End Get
        End Property

        Friend ReadOnly Property savecopy32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("savecopy32")
            End Get
        End Property

        Friend ReadOnly Property savecopy48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("savecopy48")
            End Get
        End Property

        Friend ReadOnly Property savecopy64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("savecopy64")
            End Get
        End Property

        ''' <summary>
        ''' Same lookup path: a missing "search_file" entry yields Nothing, not an exception.
        ''' </summary>
        Friend ReadOnly Property search_file16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("search_file16")
            End Get
        End Property

        Friend ReadOnly Property search_file32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("search_file32")
            End Get
        End Property

        Friend ReadOnly Property search_file48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("search_file48")
            End Get
        End Property

        Friend ReadOnly Property search_file64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("search_file64")
            End Get
        End Property

        ''' <summary>
        ''' The window_cascade keys keep their underscore, as their entries do.
        ''' </summary>
        Friend ReadOnly Property window_cascade16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("window_cascade16")
            End Get
        End Property

        Friend ReadOnly Property window_cascade32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("window_cascade32")
            End Get
        End Property

        Friend ReadOnly Property window_cascade48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("window_cascade48")
            End Get
        End Property

        Friend ReadOnly Property window_cascade64() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("window_cascade64")
            End Get
        End Property

        Friend ReadOnly Property window_vertical16() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("window_vertical16")
            End Get
        End Property

        Friend ReadOnly Property window_vertical32() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("window_vertical32")
            End Get
        End Property

        Friend ReadOnly Property window_vertical48() As Global.System.Drawing.Bitmap
            Get
                Return GetBitmap("window_vertical48")
            End Get
        End Property

        Friend ReadOnly Property window_vertical64() As Global.System.Drawing.Bitmap
            Get
                ' Reading this last property also builds the shared manager if no other image has
                ' been read yet, since every getter goes through GetBitmap.
                Return GetBitmap("window_vertical64")
            End Get
        End Property

    End Module

End Namespace
