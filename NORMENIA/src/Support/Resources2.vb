Namespace Support
''' <summary>
''' A Module rather than a class, so every member is shared. The whole process has one cached
''' ResourceManager and one culture setting, and any change to the culture is seen by every caller.
''' Friend keeps these members inside this assembly. HideModuleName lets callers reach the members
''' through the Support namespace without naming Resources2, and DebuggerNonUserCode makes the
''' debugger step over these getters.
''' </summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "15.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
 Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
Friend Module Resources2
    
    ''' <summary>
    ''' Holds the cached manager. It stays Nothing until the first read of the ResourceManager
    ''' property. Every image property below goes through that getter, so the first image lookup of
    ''' any kind creates it.
    ''' </summary>
    Private resourceMan As Global.System.Resources.ResourceManager
    
    ''' <summary>
    ''' This culture is passed to every GetObject call below. While it is Nothing, the
    ''' ResourceManager uses the calling thread's CurrentUICulture, so two threads can get different
    ''' images for the same key. Once it is set, it overrides CurrentUICulture for all threads,
    ''' because this field is shared module state.
    ''' </summary>
    Private resourceCulture As Global.System.Globalization.CultureInfo
    
    '<summary>
    '  Returns the cached ResourceManager instance used by this class.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            ' ReferenceEquals compares references only, so no equality operator defined on
            ' ResourceManager can affect the check. The manager is created on the first read, and
            ' every later read skips this branch.
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                ' The base name comes from the ResourceStrings table at index 2618, not from a
                ' literal. It must match the name of the resources embedded in this assembly. If
                ' it does not, this constructor still succeeds, and the mismatch only shows up
                ' later as a MissingManifestResourceException on the first GetObject call.
                ' GetString here runs only while the cache is empty, so changing that table entry
                ' after the first lookup does not change the base name.
                ' GetType(Resources2).Assembly ties the lookup to the assembly holding this
                ' module, whatever assembly the caller is in.
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager(ResourceStrings.GetString(2618), GetType(Resources2).Assembly)
                ' The field is assigned only after the constructor returns. If construction
                ' throws, resourceMan stays Nothing and the next read tries again, instead of
                ' caching a manager that was never built.
                resourceMan = temp
            End If
            ' After the first successful read, every call returns this same instance.
            Return resourceMan
        End Get
    End Property
    
    '<summary>
    '  Overrides the current thread's CurrentUICulture property for all
    '  resource lookups using this strongly typed resource class.
    '</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Property Culture() As Global.System.Globalization.CultureInfo
        Get
            ' Nothing here does not mean that no culture applies. It means lookups follow the
            ' current thread's CurrentUICulture at the moment of each call.
            Return resourceCulture
        End Get
        Set
            ' The new value takes effect on the next image lookup. Images already returned are not
            ' reloaded. Assigning Nothing goes back to following each thread's CurrentUICulture.
            resourceCulture = value
        End Set
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property _1416024548_Gnome_Zoom_In_48() As System.Drawing.Bitmap
        Get
            ' Resource keys are exact strings and need not match the property name. Here the
            ' hyphens in the key became underscores in the property name. The leading underscore
            ' exists only because a Visual Basic identifier cannot start with a digit. Renaming
            ' the property leaves this lookup unchanged; renaming the resource means changing this
            ' literal too. Lookups are case-sensitive unless IgnoreCase is set on the manager.
            Dim obj As Object = ResourceManager.GetObject("1416024548_Gnome-Zoom-In-48", resourceCulture)
            ' GetObject returns Nothing when no resource has this key in the requested culture or
            ' its fallbacks, and CType passes Nothing through. A missing image therefore reaches
            ' the caller as Nothing, not as an exception, and shows up only where the bitmap is
            ' used. If a resource of another type, such as an Icon, is stored under this key,
            ' CType throws InvalidCastException here.
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property _1416024550_Gnome_Zoom_Out_48() As System.Drawing.Bitmap
        Get
            ' Same key scheme as the zoom-in image: the literal keeps the hyphens that the
            ' property name replaces with underscores.
            Dim obj As Object = ResourceManager.GetObject("1416024550_Gnome-Zoom-Out-48", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property _1416025174_Location_Large() As System.Drawing.Bitmap
        Get
            ' Only the leading digits forced the underscore prefix on the property. The rest of
            ' this key is already a valid identifier and appears unchanged.
            Dim obj As Object = ResourceManager.GetObject("1416025174_Location_Large", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property _exit() As System.Drawing.Bitmap
        Get
            ' The property is named _exit because Exit is a Visual Basic keyword. The key is
            ' fetched from ResourceStrings at index 2814 on every call, not fixed in this file.
            ' Changing that table entry changes which image this returns, and a key that matches
            ' no resource makes this return Nothing.
            Dim obj As Object = ResourceManager.GetObject(ResourceStrings.GetString(2814), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property _Goto() As System.Drawing.Bitmap
        Get
            ' The underscore is needed because GoTo is a keyword, and Visual Basic keywords are
            ' case-insensitive, so Goto clashes with it too. The key comes from ResourceStrings at
            ' index 2823 on every call, with the same effects as for _exit.
            Dim obj As Object = ResourceManager.GetObject(ResourceStrings.GetString(2823), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property _Stop() As System.Drawing.Bitmap
        Get
            ' Stop is a Visual Basic statement keyword, which is why the property has a leading
            ' underscore. Its key comes from ResourceStrings at index 2832 on every call.
            Dim obj As Object = ResourceManager.GetObject(ResourceStrings.GetString(2832), resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Abatteuse() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Abatteuse", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Accect() As System.Drawing.Bitmap
        Get
            ' The key is spelled exactly as stored. Correcting the spelling here without renaming
            ' the resource makes this property return Nothing.
            Dim obj As Object = ResourceManager.GetObject("Accect", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Actions_arrow_right() As System.Drawing.Bitmap
        Get
            ' The key keeps its hyphens; only the property name uses underscores.
            Dim obj As Object = ResourceManager.GetObject("Actions-arrow-right", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property add_more_green_icone_7113_32() As System.Drawing.Bitmap
        Get
            ' Hyphens in the key became underscores in the property name, so search for the
            ' hyphenated form when locating this resource.
            Dim obj As Object = ResourceManager.GetObject("add-more-green-icone_7113_32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property AddImage() As System.Drawing.Bitmap
        Get
            ' AddImage and AddImage2 are separate keys. Nothing derives one from the other, and
            ' each must exist on its own.
            Dim obj As Object = ResourceManager.GetObject("AddImage", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property AddImage2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("AddImage2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property AddJPG() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("AddJPG", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property AddJPG2() As System.Drawing.Bitmap
        Get
            ' As with AddImage2, the digit is part of the key, not a variant selector. A missing
            ' AddJPG2 does not fall back to AddJPG.
            Dim obj As Object = ResourceManager.GetObject("AddJPG2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property addPourc() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("addPourc", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property alert() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("alert", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Ang() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Ang", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Archive() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Archive", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property ArcMap_MXD_File32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ArcMap_MXD_File32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property arrowCamleft() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("arrowCamleft", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property ArrowCamR() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ArrowCamR", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property battery() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("battery", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property battery2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("battery2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property battery3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("battery3", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Bltooth() As System.Drawing.Bitmap
        Get
            ' Bltooth, bluetooth and BT2 are three distinct keys. None of them falls back to
            ' another when one is missing.
            Dim obj As Object = ResourceManager.GetObject("Bltooth", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property bluetooth() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("bluetooth", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Brigth() As System.Drawing.Bitmap
        Get
            ' The key is spelled as stored. A corrected spelling here would no longer match the
            ' resource.
            Dim obj As Object = ResourceManager.GetObject("Brigth", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property BT2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("BT2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property buffer() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("buffer", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Buffer2() As System.Drawing.Bitmap
        Get
            ' buffer and Buffer2 differ in the case of the first letter as well as the suffix. The
            ' lookup is case-sensitive, so each key has to be written exactly as stored.
            Dim obj As Object = ResourceManager.GetObject("Buffer2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property CalArea() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("CalArea", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property calculator() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("calculator", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property camera_ajouter_icone_4959_32() As System.Drawing.Bitmap
        Get
            ' The literal keeps the hyphenated form of the key; the property name replaced each
            ' hyphen with an underscore.
            Dim obj As Object = ResourceManager.GetObject("camera-ajouter-icone_4959_32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Circle_Orange() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Circle_Orange", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Circulation() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Circulation", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Circulation1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Circulation1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property cle_USB() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("cle_USB", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Cle_USB_2() As System.Drawing.Bitmap
        Get
            ' cle_USB and Cle_USB_2 differ in case. Changing the case of either literal makes that
            ' property return Nothing.
            Dim obj As Object = ResourceManager.GetObject("Cle_USB_2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Close16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Close16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property cloud() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("cloud", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property CollectGPS() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("CollectGPS", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Computer1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Computer1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property configure_icone_3756_48() As System.Drawing.Bitmap
        Get
            ' Hyphen in the key, underscore in the property name; the literal must keep the
            ' hyphen.
            Dim obj As Object = ResourceManager.GetObject("configure-icone_3756_48", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property ControlPan() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ControlPan", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property CopyValvoBex() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("CopyValvoBex", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Crono() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Crono", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Dashboard() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Dashboard", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property delete() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("delete", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Delete_icon_32x() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Delete_icon_32x", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Deviceman() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Deviceman", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property EditingGeneralize32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("EditingGeneralize32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property EditingStopEditing32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("EditingStopEditing32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property EffectsLayerDepthPriority32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("EffectsLayerDepthPriority32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Eraser_2_icon_32x32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Eraser_2_icon_32x32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Excavator24() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Excavator24", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property excel() As System.Drawing.Bitmap
        Get
            ' excel, Excel1, Excel2 and Excel3 are four separate resources, told apart by case and
            ' suffix. Each must exist under its exact key.
            Dim obj As Object = ResourceManager.GetObject("excel", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Excel1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Excel1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Excel2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Excel2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Excel3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Excel3", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Export() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Export", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property export_icone_6924_96() As System.Drawing.Bitmap
        Get
            ' This key keeps its hyphens even though the property name cannot.
            Dim obj As Object = ResourceManager.GetObject("export-icone_6924_96", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property FindDevice() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("FindDevice", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Fleft1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Fleft1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Folder_Open_icon_32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Folder_Open_icon_32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property FolderWithGISDataOpenState32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("FolderWithGISDataOpenState32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Garmin() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Garmin", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Gps() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Gps", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property HandDram() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("HandDram", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property HeadData() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("HeadData", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property HeadData2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("HeadData2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property identify_large() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("identify_large", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property if_tree_345345() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("if_tree_345345", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Import() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Import", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Import_Feature_Class32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Import_Feature_Class32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Import1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Import1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property info_icone_8050_32() As System.Drawing.Bitmap
        Get
            ' Hyphens in the key are kept here and replaced with underscores in the property name.
            Dim obj As Object = ResourceManager.GetObject("info-icone_8050_32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Inspect() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Inspect", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property KB2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("KB2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property KB3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("KB3", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property KeyB() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("KeyB", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property KML_GroundOverlay32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("KML_GroundOverlay32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property LayerExportToFile32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("LayerExportToFile32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Lock() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Lock", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Logo_NormeNia_Win_Pr2o() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Logo_NormeNia_Win_Pr2o", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property measure() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("measure", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Mesure() As System.Drawing.Bitmap
        Get
            ' Mesure and measure are separate keys with separate images. Neither is a fallback for
            ' the other.
            Dim obj As Object = ResourceManager.GetObject("Mesure", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Mi() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Mi", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Mouse() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Mouse", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Move() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Move", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Nav_pro() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Nav_pro", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Navigator() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Navigator", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property NavLine() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("NavLine", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Network_Download_icon() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Network_Download_icon", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property NonOk() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("NonOk", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property OK() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("OK", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property OpenCam() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("OpenCam", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Pan16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Pan16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property PauseGPS() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("PauseGPS", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property PDF() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("PDF", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property percent() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("percent", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property percent_Or() As System.Drawing.Bitmap
        Get
            ' The key contains a hyphen, which the property name percent_Or replaces with an
            ' underscore. The case of Or is part of the key.
            Dim obj As Object = ResourceManager.GetObject("percent-Or", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property percent16() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("percent16", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property PointerGPS() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("PointerGPS", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Propri2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Propri2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property quit() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("quit", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property ReceiveWifi() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("ReceiveWifi", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Recherche() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Recherche", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Recherche1() As System.Drawing.Bitmap
        Get
            ' Recherche and Recherche1 are separate keys; a missing Recherche1 returns Nothing,
            ' not the Recherche image.
            Dim obj As Object = ResourceManager.GetObject("Recherche1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Rem_PDF() As System.Drawing.Bitmap
        Get
            ' Rem_PDF and RemovePDF are distinct resources, so each name must match its own stored
            ' key.
            Dim obj As Object = ResourceManager.GetObject("Rem_PDF", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Remove() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Remove", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Remove_img() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Remove_img", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property RemoveData() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("RemoveData", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property RemovePDF() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("RemovePDF", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property resize() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("resize", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property rot() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("rot", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Rot2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Rot2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Rot3() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Rot3", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property rotation_left() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("rotation_left", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property rotation_right() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("rotation_right", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Rotation2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Rotation2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property satellite() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("satellite", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property save48() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("save48", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property SaveConf() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("SaveConf", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property SelectionUnselectHighlighted32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("SelectionUnselectHighlighted32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property SendWifi() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("SendWifi", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property spline() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("spline", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property StopGPS() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("StopGPS", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Support2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Support2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Sweep() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Sweep", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property TeamV() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("TeamV", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property TeamV2() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("TeamV2", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property TmZoomToSelectedMode32() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("TmZoomToSelectedMode32", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property tractor() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("tractor", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Transporteur() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Transporteur", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Transporteur1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Transporteur1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property trash() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("trash", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property tree_48() As System.Drawing.Bitmap
        Get
            ' The key is the hyphenated form; the property name tree_48 uses an underscore because
            ' a hyphen is not allowed in an identifier.
            Dim obj As Object = ResourceManager.GetObject("tree-48", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Truck() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Truck", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Uniform() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Uniform", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Uniform1() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Uniform1", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property VersBas() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("VersBas", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property VersHaut() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("VersHaut", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Wifi_In() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Wifi_In", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property WifiOut() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("WifiOut", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property Wp_GPS() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("Wp_GPS", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property zoom() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("zoom", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property zoom_in() As System.Drawing.Bitmap
        Get
            ' zoom_in and the zoom-in image near the top of this module are looked up under
            ' different keys, so they can return different images.
            Dim obj As Object = ResourceManager.GetObject("zoom_in", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property zoom_out() As System.Drawing.Bitmap
        Get
            ' zoom_out and ZoomOut are separate keys, not a case variant of one resource. Each
            ' property returns only its own image.
            Dim obj As Object = ResourceManager.GetObject("zoom_out", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '<summary>
    '  Looks up a localized resource of type System.Drawing.Bitmap.
    '</summary>
    Friend ReadOnly Property ZoomOut() As System.Drawing.Bitmap
        Get
            ' This key has no underscore and a capital O. The case-sensitive lookup keeps it apart
            ' from zoom_out.
            Dim obj As Object = ResourceManager.GetObject("ZoomOut", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
End Module
End Namespace
