/*
 * Declares early-bound COM interfaces for a set of toolbars, each toolbar having one interface
 * that asks its view to redraw and one that receives its actions. Every Control interface here has
 * a single ViewControlRefresh at the base dispatch ID. Every Handler interface here starts with
 * the same five members at the base ID and the next four: FunctionByIdBeg, FunctionByIdEnd and the
 * dummy, show-switch and float-switch clicks. Each then adds its own toolbar's buttons, with IDs
 * rising by one. Managed code gets one of these by casting a COM object to it, which queries for
 * the interface GUID; the calls then go through the vtable in declaration order, and each result
 * comes back as a VARIANT boxed into object.
 */
namespace ScInterop
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// With no InterfaceType attribute, the runtime treats this as a dual interface and binds calls
    /// through vtable slots in the order the methods are declared. Members must therefore not be
    /// reordered, inserted or removed unless the COM side changes the same way. The GUID is the IID
    /// used when a COM object is cast to this type, and the cast throws InvalidCastException if the
    /// object does not answer for it.
    /// </summary>
    [ComImport]
    [TypeLibTypeAttribute(0x10d0), GuidAttribute("C9E8BB7D-5A71-4F30-BA86-9BBAE3909F7D")]
    public interface _Bar02TbrFact01Control01II
    {
        /// <summary>
        /// Takes no arguments. InternalCall leaves the body to the runtime's COM call stub, and the
        /// Struct return marshaling turns the VARIANT result into a boxed managed value, with an
        /// empty VARIANT arriving as null.
        /// </summary>
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ViewControlRefresh();
    }

    /// <summary>
    /// The ten members run from 0x60030000 to 0x60030009 in declaration order, so dispatch IDs and
    /// vtable slots stay aligned for late and early binding alike. Shares its GUID with no other
    /// interface here.
    /// </summary>
    [ComImport]
    [TypeLibTypeAttribute(0x10d0), GuidAttribute("C4E26FAC-C417-44F7-BDC9-0CA4784B9B15")]
    public interface _Bar02TbrFact01Handler01II
    {
        /// <summary>
        /// The identifier is passed by value as a 32-bit integer, and [In] only restates the
        /// default direction. FunctionByIdEnd, one dispatch ID higher, takes the same kind of
        /// argument.
        /// </summary>
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FunctionByIdBeg([In] int FunctionId);
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FunctionByIdEnd([In] int FunctionId);
        /// <summary>
        /// The dummy, show-switch and float-switch clicks sit at 0x60030002 to 0x60030004 in every
        /// Handler interface in this namespace. A caller binding by dispatch ID therefore finds
        /// them at the same numbers whichever toolbar handler it holds.
        /// </summary>
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarDummy01ClickHandler();
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarShowSwitchClickHandler();
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarFloatSwitchClickHandler();
        [DispId(0x60030005), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FactAddClickHandler();
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FactDeleteClickHandler();
        [DispId(0x60030007), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FactModifyClickHandler();
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FactViewClickHandler();
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FactSaveClickHandler();
    }

    /// <summary>
    /// Has the same single-member shape as the fact Control interface and differs only by GUID. The
    /// two types are therefore not interchangeable: a cast to one does not make the other
    /// available.
    /// </summary>
    [ComImport]
    [TypeLibTypeAttribute(0x10d0), GuidAttribute("2DCA8E1F-3420-49AE-825F-59EB9FB61670")]
    public interface _Bar02TbrFilter01Control01II
    {
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ViewControlRefresh();
    }

    /// <summary>
    /// Has eleven members, one more than the fact handler, with the last dispatch ID at 0x6003000a.
    /// </summary>
    [ComImport]
    [TypeLibTypeAttribute(0x10d0), GuidAttribute("44723811-1B97-4F1A-8442-0214B16584DB")]
    public interface _Bar02TbrFilter01Handler01II
    {
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FunctionByIdBeg([In] int FunctionId);
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FunctionByIdEnd([In] int FunctionId);
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarDummy01ClickHandler();
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarShowSwitchClickHandler();
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarFloatSwitchClickHandler();
        /// <summary>
        /// The filter-specific block runs apply, add, delete, modify, save and save-as at
        /// 0x60030005 to 0x6003000a. Save and save-as are separate members with no arguments, so
        /// any target name is not supplied through this call.
        /// </summary>
        [DispId(0x60030005), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FilterApplyClickHandler();
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FilterAddClickHandler();
        [DispId(0x60030007), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FilterDeleteClickHandler();
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FilterModifyClickHandler();
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FilterSaveClickHandler();
        /// <summary>
        /// 0x6003000a is ten above the base ID, following straight on from save at 0x60030009.
        /// </summary>
        [DispId(0x6003000a), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FilterSaveAsClickHandler();
    }

    [ComImport]
    [TypeLibTypeAttribute(0x10d0), GuidAttribute("752F810F-508A-4F33-BA7D-EBE586E581D8")]
    public interface _Bar02TbrFind01Control01II
    {
        /// <summary>
        /// The Control interfaces all reuse the base dispatch ID for their refresh member, because
        /// each is a distinct interface with its own ID space.
        /// </summary>
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ViewControlRefresh();
    }

    /// <summary>
    /// Has eleven members. After the five shared ones come find and replace, each in three
    /// directions.
    /// </summary>
    [ComImport]
    [TypeLibTypeAttribute(0x10d0), GuidAttribute("795045C8-86ED-4F39-A184-53D3A97500A6")]
    public interface _Bar02TbrFind01Handler01II
    {
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FunctionByIdBeg([In] int FunctionId);
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FunctionByIdEnd([In] int FunctionId);
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarDummy01ClickHandler();
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarShowSwitchClickHandler();
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarFloatSwitchClickHandler();
        /// <summary>
        /// Find and replace come as previous, next and all, at IDs 0x60030005 to 0x6003000a.
        /// Direction and scope are chosen by which member is called, since none takes an argument.
        /// </summary>
        [DispId(0x60030005), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FindPreviousClickHandler();
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FindNextClickHandler();
        [DispId(0x60030007), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FindAllClickHandler();
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ReplacePreviousClickHandler();
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ReplaceNextClickHandler();
        [DispId(0x6003000a), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ReplaceAllClickHandler();
    }

    [ComImport]
    [TypeLibTypeAttribute(0x10d0), GuidAttribute("C0A6FC9A-88D2-414D-9EC3-1A468F137CB5")]
    public interface _Bar02TbrMessage01Control01II
    {
        /// <summary>
        /// Same refresh member and dispatch ID as the other Control interfaces, reached through
        /// this interface's own GUID.
        /// </summary>
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ViewControlRefresh();
    }

    /// <summary>
    /// Holds only the five members shared by every Handler interface here, so its highest dispatch
    /// ID is 0x60030004 and it adds no toolbar-specific buttons.
    /// </summary>
    [ComImport]
    [TypeLibTypeAttribute(0x10d0), GuidAttribute("4D37233B-1247-4B0E-9C7E-66A6A5C25EF3")]
    public interface _Bar02TbrMessage01Handler01II
    {
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FunctionByIdBeg([In] int FunctionId);
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FunctionByIdEnd([In] int FunctionId);
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarDummy01ClickHandler();
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarShowSwitchClickHandler();
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarFloatSwitchClickHandler();
    }

    [ComImport]
    [TypeLibTypeAttribute(0x10d0), GuidAttribute("3F9E5895-40AF-409B-BF5C-86CAB23B98F1")]
    public interface _Bar02TbrOlap01Control01II
    {
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ViewControlRefresh();
    }

    /// <summary>
    /// Has twelve members, the most of any interface here, with IDs running from 0x60030000 to
    /// 0x6003000b.
    /// </summary>
    [ComImport]
    [TypeLibTypeAttribute(0x10d0), GuidAttribute("6FFA3F63-08A1-4CC5-BAAC-FCEC4EDD4B40")]
    public interface _Bar02TbrOlap01Handler01II
    {
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FunctionByIdBeg([In] int FunctionId);
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FunctionByIdEnd([In] int FunctionId);
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarDummy01ClickHandler();
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarShowSwitchClickHandler();
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarFloatSwitchClickHandler();
        /// <summary>
        /// The layout actions take 0x60030005 through 0x6003000b in this order: apply, add, delete,
        /// modify, save, measure, fact. Measure and fact come after save, so inserting a member
        /// before them would shift both their vtable slots.
        /// </summary>
        [DispId(0x60030005), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object LayoutApplyClickHandler();
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object LayoutAddClickHandler();
        [DispId(0x60030007), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object LayoutDeleteClickHandler();
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object LayoutModifyClickHandler();
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object LayoutSaveClickHandler();
        [DispId(0x6003000a), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object LayoutMeasureClickHandler();
        [DispId(0x6003000b), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object LayoutFactClickHandler();
    }

    [ComImport]
    [TypeLibTypeAttribute(0x10d0), GuidAttribute("89437076-DE20-4E78-9CCC-25CCF2059310")]
    public interface _Bar02TbrPage01Control01II
    {
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ViewControlRefresh();
    }

    /// <summary>
    /// Has ten members, ending at 0x60030009, with the page navigation buttons following apply.
    /// </summary>
    [ComImport]
    [TypeLibTypeAttribute(0x10d0), GuidAttribute("C0FC2383-99BA-4FA7-916D-FB2DB0D6F5F0")]
    public interface _Bar02TbrPage01Handler01II
    {
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FunctionByIdBeg([In] int FunctionId);
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FunctionByIdEnd([In] int FunctionId);
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarDummy01ClickHandler();
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarShowSwitchClickHandler();
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarFloatSwitchClickHandler();
        [DispId(0x60030005), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object PageApplyClickHandler();
        /// <summary>
        /// Previous, next, first and last take no page number. The COM object works out the target
        /// page itself, and each call's VARIANT result is all that comes back.
        /// </summary>
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object PagePreviousClickHandler();
        [DispId(0x60030007), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object PageNextClickHandler();
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object PageFirstClickHandler();
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object PageLastClickHandler();
    }

    [ComImport]
    [TypeLibTypeAttribute(0x10d0), GuidAttribute("E07A4434-8448-40B9-A617-ECAA830B6D67")]
    public interface _Bar02TbrSearch01Control01II
    {
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ViewControlRefresh();
    }

    /// <summary>
    /// Has seven members, ending at 0x60030006 with two search-specific buttons after the shared
    /// five.
    /// </summary>
    [ComImport]
    [TypeLibTypeAttribute(0x10d0), GuidAttribute("AC033482-3167-48D5-9285-912797F8D1E8")]
    public interface _Bar02TbrSearch01Handler01II
    {
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FunctionByIdBeg([In] int FunctionId);
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FunctionByIdEnd([In] int FunctionId);
        [DispId(0x60030002), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarDummy01ClickHandler();
        [DispId(0x60030003), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarShowSwitchClickHandler();
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ToolbarFloatSwitchClickHandler();
        /// <summary>
        /// Add and switch are the only search-specific members, at 0x60030005 and 0x60030006.
        /// </summary>
        [DispId(0x60030005), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object SearchAddClickHandler();
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object SearchSwitchClickHandler();
    }

    /// <summary>
    /// A zoom Control interface is declared here; the zoom Handler interface is declared in
    /// Interop.ScInterop.CoclassInterfaces.cs.
    /// </summary>
    [ComImport]
    [TypeLibTypeAttribute(0x10d0), GuidAttribute("64947D8B-2076-4518-8A1A-F63E7E508C8A")]
    public interface _Bar02TbrZoom01Control01II
    {
        /// <summary>
        /// Refresh for the zoom toolbar, at the same base dispatch ID as every other Control
        /// interface here.
        /// </summary>
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ViewControlRefresh();
    }
}
