Namespace My.Resources
    ''' <summary>
    ''' Typed access to the embedded language files. Each Lang_ property returns the raw bytes of
    ''' one file, and all members are shared.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend Class resLanguages

        ''' <summary>
        ''' Shared cache for the resource manager. It stays Nothing until the ResourceManager getter
        ''' first runs, and no other member assigns it.
        ''' </summary>
        Private Shared resourceMan As Global.System.Resources.ResourceManager

        ''' <summary>
        ''' Every GetObject call below passes this culture as its second argument. It starts as
        ''' Nothing, and only the Culture setter changes it.
        ''' </summary>
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        ''' <summary>
        ''' Every member is shared, so an instance holds no state, and creating one has no effect on
        ''' any lookup. The Friend level limits construction to this assembly.
        ''' </summary>
        Friend Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The Advanced setting only hides this property from the default member lists of editors
        ''' that honor it. Calls to it still compile and behave the same.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager As Global.System.Resources.ResourceManager
            Get
                ' The manager is created on first use and then reused, so every property reads
                ' through one instance.
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    ' This base name must equal the embedded resource's manifest name. If it
                    ' differs, the first GetObject call throws a MissingManifestResourceException.
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("MSN_Virus_Remover.resLanguages", GetType(resLanguages).Assembly)
                    ' The field is set only after the constructor has returned, so the check above
                    ' keeps seeing Nothing until a complete manager exists.
                    resourceMan = temp
                End If
                ' Each Lang_ getter reaches resources through this property, not through the
                ' field, so the lazy creation above has always run before any lookup.
                Return resourceMan
            End Get
        End Property

        ''' <summary>
        ''' While this is Nothing, lookups use the current UI culture. Setting it changes which
        ''' localized set every Lang_ property reads from.
        ''' </summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture As Global.System.Globalization.CultureInfo
            Get
                ' Returns exactly what was last set, or Nothing if the setter was never called. It
                ' does not report the UI culture that lookups use in that case.
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                ' This class holds no lookup results, so a new culture takes effect on the next
                ' read of any Lang_ property. Byte arrays read earlier still come from the old
                ' culture.
                resourceCulture = value
            End Set
        End Property

        ''' <summary>
        ''' Each property name and its string key must stay identical, including the double
        ''' underscores in the Chinese entries. A key with no matching resource returns Nothing
        ''' rather than failing.
        ''' </summary>
        Friend Shared ReadOnly Property Lang_Albanian As Byte()
            Get
                ' GetObject returns Nothing when no resource has this name, and the cast passes
                ' Nothing on, so callers must check before reading the bytes.
                Dim obj As Object = ResourceManager.GetObject("Lang_Albanian", resourceCulture)
                ' The cast throws an InvalidCastException if the resource stored under this key is
                ' not a byte array.
                Return CType(obj, Byte())
            End Get
        End Property

        ''' <summary>
        ''' Like every Lang_ getter, this one calls GetObject again on each read instead of keeping
        ''' the result in a field.
        ''' </summary>
        Friend Shared ReadOnly Property Lang_Arabic As Byte()
            Get
                ' For example, with Culture set to fr-FR, the manager looks for this key in fr-FR
                ' resources, then in fr, then in the neutral resources. It returns Nothing only if
                ' none of them holds the key.
                Dim obj As Object = ResourceManager.GetObject("Lang_Arabic", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        ''' <summary>
        ''' Brazilian and Portuguese are separate keys, so each property reads its own resource, and
        ''' neither falls back to the other when its own is absent.
        ''' </summary>
        Friend Shared ReadOnly Property Lang_Brazilian As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Lang_Brazilian", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        ''' <summary>
        ''' The key also keeps the trailing underscore. A key typed without it finds no resource,
        ''' and the getter returns Nothing.
        ''' </summary>
        Friend Shared ReadOnly Property Lang_Chinese__Simplified_ As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Lang_Chinese__Simplified_", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        ''' <summary>
        ''' Simplified and Traditional differ only after the double underscore. If this key were
        ''' copied from the entry above and left unedited, this property would silently return the
        ''' Simplified bytes.
        ''' </summary>
        Friend Shared ReadOnly Property Lang_Chinese__Traditional_ As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Lang_Chinese__Traditional_", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        Friend Shared ReadOnly Property Lang_Danish As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Lang_Danish", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        Friend Shared ReadOnly Property Lang_Dutch As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Lang_Dutch", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        ''' <summary>
        ''' Nothing in this class treats English as a default. If another getter returns Nothing,
        ''' this class does not substitute these bytes.
        ''' </summary>
        Friend Shared ReadOnly Property Lang_English As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Lang_English", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        Friend Shared ReadOnly Property Lang_Estonian As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Lang_Estonian", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        Friend Shared ReadOnly Property Lang_French As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Lang_French", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        Friend Shared ReadOnly Property Lang_German As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Lang_German", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        Friend Shared ReadOnly Property Lang_Greek As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Lang_Greek", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        Friend Shared ReadOnly Property Lang_Hebrew As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Lang_Hebrew", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        Friend Shared ReadOnly Property Lang_Hungarian As Byte()
            Get
                ' ResourceManager matches keys case-sensitively unless its IgnoreCase property is
                ' set, and this class never sets it. "lang_hungarian", for example, would find
                ' nothing.
                Dim obj As Object = ResourceManager.GetObject("Lang_Hungarian", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        Friend Shared ReadOnly Property Lang_Italian As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Lang_Italian", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        Friend Shared ReadOnly Property Lang_Korean As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Lang_Korean", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        Friend Shared ReadOnly Property Lang_Norwegian As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Lang_Norwegian", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        Friend Shared ReadOnly Property Lang_Polish As Byte()
            Get
                ' The culture argument is the shared field, not the thread's own UI culture, so a
                ' Culture value set anywhere in the program changes this result for every caller.
                Dim obj As Object = ResourceManager.GetObject("Lang_Polish", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        Friend Shared ReadOnly Property Lang_Portuguese As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Lang_Portuguese", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        Friend Shared ReadOnly Property Lang_Russian As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Lang_Russian", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        Friend Shared ReadOnly Property Lang_Spanish As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Lang_Spanish", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        Friend Shared ReadOnly Property Lang_Swedish As Byte()
            Get
                Dim obj As Object = ResourceManager.GetObject("Lang_Swedish", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property

        Friend Shared ReadOnly Property Lang_Turkish As Byte()
            Get
                ' A new language needs both an embedded resource and a getter in this same
                ' pattern. A getter with no matching resource still compiles, but it returns
                ' Nothing at run time.
                Dim obj As Object = ResourceManager.GetObject("Lang_Turkish", resourceCulture)
                Return CType(obj, Byte())
            End Get
        End Property
    End Class
End Namespace
