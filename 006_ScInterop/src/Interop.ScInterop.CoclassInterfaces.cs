/*
 * Declares COM interop interfaces. The runtime routes their methods to a COM object, and none of
 * them carries a managed body. Two interfaces carry members, with the dispatch id and the return
 * marshaling set on each member. The rest are empty coclass interfaces that tie an interface name
 * to a creatable class. A caller writes new on one of the empty interfaces, the C# compiler
 * creates the class named in its CoClass attribute, and calls then go through the inherited base
 * interface. Every method hands back a VARIANT unwrapped to object, so callers must check or cast
 * what comes back.
 */
namespace ScInterop
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// The zoom Handler interface, the dispatch interface of WindowStarterIIClass, and the coclass
    /// interfaces that name each creatable class. Their members are those the classes carry, with
    /// the interface DispIds 0x6003xxxx. The type library is not in this checkout, so the two IIDs
    /// below are new ones, not the registered ones; the coclass interfaces reuse the IID of the
    /// dispatch interface they extend.
    /// </summary>
    [ComImport]
    [TypeLibTypeAttribute(0x10d0), GuidAttribute("0C942A5E-7B81-4096-BA77-A727F4ED08A0")]
    public interface _Bar02TbrZoom01Handler01II
    {
        /// <summary>
        /// With no InterfaceType attribute these interfaces are dual, so declaration order fixes
        /// the vtable slot each early-bound call uses. Inserting, removing or reordering members
        /// shifts every later slot out of line with the COM object, while the DispIds only matter
        /// to late-bound IDispatch callers. InternalCall leaves each body to the runtime's COM call
        /// path, and UnmanagedType.Struct on the return means a VARIANT of any COM type can arrive.
        /// </summary>
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FunctionByIdBeg([In] int FunctionId);
        /// <summary>
        /// Takes the same int id as FunctionByIdBeg, but nothing in these declarations ties an End
        /// call to an earlier Beg call. Any required order between them is up to the object.
        /// </summary>
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object FunctionByIdEnd([In] int FunctionId);
        /// <summary>
        /// The click handlers carry no arguments, so any state they read or change belongs to the
        /// object itself, not to the caller.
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
        object ZoomApplyClickHandler();
        /// <summary>
        /// ZoomMinusClickHandler and ZoomPlusClickHandler have identical signatures, so swapping
        /// their DispIds or their order still compiles and silently calls the other one.
        /// </summary>
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ZoomMinusClickHandler();
        [DispId(0x60030007), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ZoomPlusClickHandler();
    }

    [ComImport]
    [TypeLibTypeAttribute(0x10d0), GuidAttribute("474B37D1-E37E-4A0E-9B66-6915BFC38E23")]
    public interface _WindowStarterII
    {
        /// <summary>
        /// DispIds here begin at 0x60030006 and so overlap the last two in the zoom handler
        /// interface. That is harmless because each dispatch interface has its own id space, but
        /// within this interface each id must stay unique and in step with the object.
        /// </summary>
        [DispId(0x60030006), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object WindowCreate([In] bool yes);
        [DispId(0x60030007), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object WindowShow([In] bool yes);
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object WindowProperty([In] bool yes);
        /// <summary>
        /// Like every member of this interface, this takes one bool and returns object. With
        /// fourteen members of one shape, a misplaced slot or DispId binds without any type error
        /// and calls the wrong routine.
        /// </summary>
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object WindowPlacementDeserialize([In] bool yes);
        [DispId(0x6003000A), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object BaringSupport([In] bool yes);
        [DispId(0x6003000B), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object BaringDeserialize([In] bool yes);
        [DispId(0x6003000C), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object BaringInstance([In] bool yes);
        [DispId(0x6003000D), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object BaringLink([In] bool yes);
        [DispId(0x6003000E), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object DockingSupport([In] bool yes);
        [DispId(0x6003000F), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object DockingDeserialize([In] bool yes);
        [DispId(0x60030010), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object DockingInstance([In] bool yes);
        [DispId(0x60030011), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object DockingLink([In] bool yes);
        /// <summary>
        /// ParentChild and ChildParent in particular differ only by name and DispId, so an exchange
        /// of either between them goes unnoticed until run time.
        /// </summary>
        [DispId(0x60030012), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ParentChild([In] bool yes);
        [DispId(0x60030013), MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ChildParent([In] bool yes);
    }

    /// <summary>
    /// Lets new Bar02ClientII() compile: the compiler creates Bar02ClientIIClass and returns it
    /// typed as this interface. The empty body means every callable member comes from
    /// _Bar02ClientII.
    /// </summary>
    [ComImport, GuidAttribute("9AB8B210-43F4-423B-B1F7-6090C3EBB6A1"), CoClass(typeof(Bar02ClientIIClass))]
    public interface Bar02ClientII : _Bar02ClientII
    {
    }

    [ComImport, GuidAttribute("ED93CD35-FE0F-4F3C-B197-4EE564D11F83"), CoClass(typeof(Bar02TbrAction01Control01IIClass))]
    public interface Bar02TbrAction01Control01II : _Bar02TbrAction01Control01II
    {
    }

    [ComImport, GuidAttribute("4CB2914C-64E8-4BCB-8521-01960FC8AB4A"), CoClass(typeof(Bar02TbrAction01Handler01IIClass))]
    public interface Bar02TbrAction01Handler01II : _Bar02TbrAction01Handler01II
    {
    }

    [ComImport, GuidAttribute("DA40FD1A-A419-41E8-B38E-E5DBAD768A87"), CoClass(typeof(Bar02TbrButton01Control01IIClass))]
    public interface Bar02TbrButton01Control01II : _Bar02TbrButton01Control01II
    {
    }

    [ComImport, GuidAttribute("C2043D9B-A372-433D-BD66-3CC8DAC2EF22"), CoClass(typeof(Bar02TbrButton01Handler01IIClass))]
    public interface Bar02TbrButton01Handler01II : _Bar02TbrButton01Handler01II
    {
    }

    [ComImport, GuidAttribute("961D9795-05E4-4000-825F-4284220AFDF5"), CoClass(typeof(Bar02TbrCulture01Control01IIClass))]
    public interface Bar02TbrCulture01Control01II : _Bar02TbrCulture01Control01II
    {
    }

    [ComImport, GuidAttribute("768D17C8-9BA7-4E75-ABCA-034294E7D7D1"), CoClass(typeof(Bar02TbrCulture01Handler01IIClass))]
    public interface Bar02TbrCulture01Handler01II : _Bar02TbrCulture01Handler01II
    {
    }

    [ComImport, GuidAttribute("C9E8BB7D-5A71-4F30-BA86-9BBAE3909F7D"), CoClass(typeof(Bar02TbrFact01Control01IIClass))]
    public interface Bar02TbrFact01Control01II : _Bar02TbrFact01Control01II
    {
    }

    [ComImport, GuidAttribute("C4E26FAC-C417-44F7-BDC9-0CA4784B9B15"), CoClass(typeof(Bar02TbrFact01Handler01IIClass))]
    public interface Bar02TbrFact01Handler01II : _Bar02TbrFact01Handler01II
    {
    }

    [ComImport, GuidAttribute("2DCA8E1F-3420-49AE-825F-59EB9FB61670"), CoClass(typeof(Bar02TbrFilter01Control01IIClass))]
    public interface Bar02TbrFilter01Control01II : _Bar02TbrFilter01Control01II
    {
    }

    [ComImport, GuidAttribute("44723811-1B97-4F1A-8442-0214B16584DB"), CoClass(typeof(Bar02TbrFilter01Handler01IIClass))]
    public interface Bar02TbrFilter01Handler01II : _Bar02TbrFilter01Handler01II
    {
    }

    /// <summary>
    /// Each empty interface here names its own class in CoClass. Pointing two of them at one class
    /// would make both new expressions create the same object type.
    /// </summary>
    [ComImport, GuidAttribute("752F810F-508A-4F33-BA7D-EBE586E581D8"), CoClass(typeof(Bar02TbrFind01Control01IIClass))]
    public interface Bar02TbrFind01Control01II : _Bar02TbrFind01Control01II
    {
    }

    [ComImport, GuidAttribute("795045C8-86ED-4F39-A184-53D3A97500A6"), CoClass(typeof(Bar02TbrFind01Handler01IIClass))]
    public interface Bar02TbrFind01Handler01II : _Bar02TbrFind01Handler01II
    {
    }

    [ComImport, GuidAttribute("C0A6FC9A-88D2-414D-9EC3-1A468F137CB5"), CoClass(typeof(Bar02TbrMessage01Control01IIClass))]
    public interface Bar02TbrMessage01Control01II : _Bar02TbrMessage01Control01II
    {
    }

    [ComImport, GuidAttribute("4D37233B-1247-4B0E-9C7E-66A6A5C25EF3"), CoClass(typeof(Bar02TbrMessage01Handler01IIClass))]
    public interface Bar02TbrMessage01Handler01II : _Bar02TbrMessage01Handler01II
    {
    }

    [ComImport, GuidAttribute("3F9E5895-40AF-409B-BF5C-86CAB23B98F1"), CoClass(typeof(Bar02TbrOlap01Control01IIClass))]
    public interface Bar02TbrOlap01Control01II : _Bar02TbrOlap01Control01II
    {
    }

    [ComImport, GuidAttribute("6FFA3F63-08A1-4CC5-BAAC-FCEC4EDD4B40"), CoClass(typeof(Bar02TbrOlap01Handler01IIClass))]
    public interface Bar02TbrOlap01Handler01II : _Bar02TbrOlap01Handler01II
    {
    }

    [ComImport, GuidAttribute("89437076-DE20-4E78-9CCC-25CCF2059310"), CoClass(typeof(Bar02TbrPage01Control01IIClass))]
    public interface Bar02TbrPage01Control01II : _Bar02TbrPage01Control01II
    {
    }

    [ComImport, GuidAttribute("C0FC2383-99BA-4FA7-916D-FB2DB0D6F5F0"), CoClass(typeof(Bar02TbrPage01Handler01IIClass))]
    public interface Bar02TbrPage01Handler01II : _Bar02TbrPage01Handler01II
    {
    }

    [ComImport, GuidAttribute("E07A4434-8448-40B9-A617-ECAA830B6D67"), CoClass(typeof(Bar02TbrSearch01Control01IIClass))]
    public interface Bar02TbrSearch01Control01II : _Bar02TbrSearch01Control01II
    {
    }

    [ComImport, GuidAttribute("AC033482-3167-48D5-9285-912797F8D1E8"), CoClass(typeof(Bar02TbrSearch01Handler01IIClass))]
    public interface Bar02TbrSearch01Handler01II : _Bar02TbrSearch01Handler01II
    {
    }

    /// <summary>
    /// A cast to one of these interfaces makes the runtime ask the object for the GUID given here.
    /// A GUID the object does not answer to makes the cast fail even though the code compiles.
    /// </summary>
    [ComImport, GuidAttribute("64947D8B-2076-4518-8A1A-F63E7E508C8A"), CoClass(typeof(Bar02TbrZoom01Control01IIClass))]
    public interface Bar02TbrZoom01Control01II : _Bar02TbrZoom01Control01II
    {
    }

    /// <summary>
    /// This GUID is the same as the one on _Bar02TbrZoom01Handler01II, so both names share one
    /// interface identity. Changing either GUID alone would make a cast to one of them query an IID
    /// the object may not expose.
    /// </summary>
    [ComImport, GuidAttribute("0C942A5E-7B81-4096-BA77-A727F4ED08A0"), CoClass(typeof(Bar02TbrZoom01Handler01IIClass))]
    public interface Bar02TbrZoom01Handler01II : _Bar02TbrZoom01Handler01II
    {
    }

    /// <summary>
    /// Same pairing as above: this GUID equals the one on _WindowStarterII, and new
    /// WindowStarterII() creates WindowStarterIIClass. Keep the two GUIDs in step when changing
    /// either.
    /// </summary>
    [ComImport, GuidAttribute("474B37D1-E37E-4A0E-9B66-6915BFC38E23"), CoClass(typeof(WindowStarterIIClass))]
    public interface WindowStarterII : _WindowStarterII
    {
    }
}
