/*
 * Declares managed bindings for a set of COM automation types: several dual dispatch interfaces,
 * one creatable coclass, and three enums of integer codes. None of the methods has a managed body.
 * The runtime forwards each call to the COM object, marshals bool arguments as VARIANT_BOOL and
 * results as VARIANTs, and turns a failing HRESULT into an exception. The declared order of
 * methods in each interface fixes its vtable slots, and each DispId fixes its late-bound identity,
 * so both must stay in step with the server's type library. The enums cross the boundary as plain
 * 32-bit integers, and none of them is a flags enum.
 */
namespace ScInterop {
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// Because of ComImport, casting a COM object to this interface makes the runtime call
    /// QueryInterface with this GUID as the IID. If the object does not support that IID, the cast
    /// throws InvalidCastException. FDual means the interface is reachable both through its vtable
    /// and through IDispatch. FNonExtensible means the object's set of dispatch members is fixed at
    /// run time.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("8F82D4A2-1D89-41D2-AD63-F6B03A0F6413")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface _AppNfyIcoDnInVbII {
        
        /// <summary>
        /// InternalCall on a ComImport interface member means the runtime supplies the call and
        /// routes it through the member's vtable slot, which comes after IUnknown's and IDispatch's
        /// entries. The bool is passed as a VARIANT_BOOL, so true becomes -1. The returned VARIANT
        /// is unpacked into object, so an empty VARIANT arrives as null and must be checked before
        /// any cast.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030006)]
        object CommandExitApplicationPost([System.Runtime.InteropServices.InAttribute()] bool enableUserInteraction);
    }
    
    /// <summary>
    /// Same marshaling shape as the interface above. Its members come in HandlerStart/DataStart
    /// pairs, one pair per toolbar name, with consecutive DispIds.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("9AB8B210-43F4-423B-B1F7-6090C3EBB6A1")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface _Bar02ClientII {
        
        /// <summary>
        /// This first declared member takes the first vtable slot after IDispatch. Inserting or
        /// reordering members here shifts every early-bound call below it onto a different server
        /// method, even though the DispIds would still read correctly.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x6003002D)]
        object ToolbarOlap01HandlerStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        /// <summary>
        /// DispIds run from 0x6003002D to 0x60030042, rising by one per member, which gives
        /// twenty-two values for the twenty-two members. A late-bound caller using
        /// IDispatch::Invoke depends on these exact numbers rather than on declaration order.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x6003002E)]
        object ToolbarOlap01DataStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        /// <summary>
        /// The parameter carries only In, so any change the server makes to it is not copied back
        /// to the caller.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x6003002F)]
        object ToolbarPage01HandlerStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        /// <summary>
        /// Passing false still makes the full COM call. No managed code checks the flag first,
        /// because the method has no managed body.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030030)]
        object ToolbarPage01DataStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        /// <summary>
        /// Any exception raised here comes from the failing HRESULT returned by the COM call; the
        /// declaration itself adds no handling.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030031)]
        object ToolbarFind01HandlerStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        /// <summary>
        /// Like every member of this interface, it returns a VARIANT converted to object. The
        /// caller must know which VARIANT type to expect before casting the result.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030032)]
        object ToolbarFind01DataStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        /// <summary>
        /// The Culture pair sits seventh and eighth in the declaration, matching DispIds 0x60030033
        /// and 0x60030034, so declaration order and DispId order agree.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030033)]
        object ToolbarCulture01HandlerStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030034)]
        object ToolbarCulture01DataStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        /// <summary>
        /// The Zoom pair continues the one-step DispId sequence. Any new member placed between
        /// existing ones would break that pattern and the vtable layout together.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030035)]
        object ToolbarZoom01HandlerStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        /// <summary>
        /// Worked check: 0x60030036 is 0x6003002D plus 9, which makes it the tenth member, and it
        /// is the tenth in the declaration. Keeping this arithmetic intact is a quick way to
        /// confirm the order after an edit.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030036)]
        object ToolbarZoom01DataStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030037)]
        object ToolbarMessage01HandlerStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030038)]
        object ToolbarMessage01DataStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        /// <summary>
        /// A failure HRESULT from the server surfaces as COMException, or as the mapped .NET
        /// exception for well-known codes, because the signature does not use PreserveSig.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030039)]
        object ToolbarFact01HandlerStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x6003003A)]
        object ToolbarFact01DataStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x6003003B)]
        object ToolbarButton01HandlerStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        /// <summary>
        /// The returned object may be a boxed value, a string, a wrapper around a COM object, or
        /// null, depending on which VARIANT type the server places in the result.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x6003003C)]
        object ToolbarButton01DataStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x6003003D)]
        object ToolbarAction01HandlerStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x6003003E)]
        object ToolbarAction01DataStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        /// <summary>
        /// The Search pair is distinct from the Find pair above. The two have separate DispIds and
        /// slots, so a call site cannot substitute one for the other.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x6003003F)]
        object ToolbarSearch01HandlerStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030040)]
        object ToolbarSearch01DataStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030041)]
        object ToolbarFilter01HandlerStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        /// <summary>
        /// This is the last member and holds the highest DispId in the interface, 0x60030042.
        /// Anything appended after it takes the next vtable slot.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030042)]
        object ToolbarFilter01DataStart([System.Runtime.InteropServices.InAttribute()] bool yes);
    }
    
    /// <summary>
    /// This interface's single member has DispId 0x60030000, the same number used in the other
    /// interfaces of this shape. DispIds are scoped to one interface, so the repeated value does
    /// not clash.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("DA40FD1A-A419-41E8-B38E-E5DBAD768A87")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface _Bar02TbrButton01Control01II {
        
        /// <summary>
        /// The method takes no arguments and returns a VARIANT. A caller that ignores the result
        /// simply drops the converted object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030000)]
        object ViewControlRefresh();
    }
    
    /// <summary>
    /// DispIds here start at 0x60030000 and rise by one per member in declaration order. As a
    /// result, a member's DispId offset equals its position among the declared members.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("C2043D9B-A372-433D-BD66-3CC8DAC2EF22")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface _Bar02TbrButton01Handler01II {
        
        /// <summary>
        /// The int is marshaled as a 32-bit signed value. No range or sign check runs on the
        /// managed side before the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030000)]
        object FunctionByIdBeg([System.Runtime.InteropServices.InAttribute()] int FunctionId);
        
        /// <summary>
        /// It shares its signature with FunctionByIdBeg and differs only in DispId, 0x60030001
        /// against 0x60030000. Mixing the two up at a call site still compiles.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030001)]
        object FunctionByIdEnd([System.Runtime.InteropServices.InAttribute()] int FunctionId);
        
        /// <summary>
        /// Members without parameters still return a VARIANT, just like those that take one.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030002)]
        object ToolbarDummy01ClickHandler();
        
        /// <summary>
        /// This member and the next one, ToolbarFloatSwitchClickHandler, keep the same names and
        /// DispIds in all three handler interfaces.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030003)]
        object ToolbarShowSwitchClickHandler();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030004)]
        object ToolbarFloatSwitchClickHandler();
        
        /// <summary>
        /// DispId 0x60030005 means ButtonOkClickHandler on this interface but
        /// CultureApplyClickHandler on the Culture handler interface. For a late-bound call the
        /// number only makes sense together with the interface being called.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030005)]
        object ButtonOkClickHandler();
        
        /// <summary>
        /// Apply, Cancel and Close continue at 0x60030006 through 0x60030008. Only this handler
        /// interface declares members at those DispIds.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030006)]
        object ButtonApplyClickHandler();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030007)]
        object ButtonCancelClickHandler();
        
        /// <summary>
        /// This is the last of nine members. Its DispId of 0x60030008 equals its zero-based
        /// position, 8, added to 0x60030000.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030008)]
        object ButtonCloseClickHandler();
    }
    
    /// <summary>
    /// Its five members match the first five of the Button handler in name, signature and DispId.
    /// However, the two interfaces have different IIDs and no shared base, so each needs its own
    /// cast, and each cast makes its own QueryInterface call.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("4CB2914C-64E8-4BCB-8521-01960FC8AB4A")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface _Bar02TbrAction01Handler01II {
        
        /// <summary>
        /// The parameter marshals the same way as in the Button handler. Its id is passed through
        /// unchecked.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030000)]
        object FunctionByIdBeg([System.Runtime.InteropServices.InAttribute()] int FunctionId);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030001)]
        object FunctionByIdEnd([System.Runtime.InteropServices.InAttribute()] int FunctionId);
        
        /// <summary>
        /// Declared in the same slot as in the Button and Culture handlers, the third after
        /// IDispatch.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030002)]
        object ToolbarDummy01ClickHandler();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030003)]
        object ToolbarShowSwitchClickHandler();
        
        /// <summary>
        /// This is the final member here, so the interface stops at DispId 0x60030004.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030004)]
        object ToolbarFloatSwitchClickHandler();
    }
    
    /// <summary>
    /// This interface has the same shape as the Button control interface but a different IID. An
    /// object supporting one is not thereby castable to the other.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("ED93CD35-FE0F-4F3C-B197-4EE564D11F83")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface _Bar02TbrAction01Control01II {
        
        /// <summary>
        /// The number of arguments is the same as on the Button control interface: none.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030000)]
        object ViewControlRefresh();
    }
    
    /// <summary>
    /// This is a third single-member control interface with its own IID. Its only method again sits
    /// at DispId 0x60030000.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("961D9795-05E4-4000-825F-4284220AFDF5")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface _Bar02TbrCulture01Control01II {
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030000)]
        object ViewControlRefresh();
    }
    
    /// <summary>
    /// It repeats the five shared handler members and then adds one of its own at DispId
    /// 0x60030005.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("768D17C8-9BA7-4E75-ABCA-034294E7D7D1")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface _Bar02TbrCulture01Handler01II {
        
        /// <summary>
        /// Callers pass a plain int, and the same value is accepted regardless of which handler
        /// interface is used.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030000)]
        object FunctionByIdBeg([System.Runtime.InteropServices.InAttribute()] int FunctionId);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030001)]
        object FunctionByIdEnd([System.Runtime.InteropServices.InAttribute()] int FunctionId);
        
        /// <summary>
        /// Its slot and DispId match the Dummy member in the other two handler interfaces.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030002)]
        object ToolbarDummy01ClickHandler();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030003)]
        object ToolbarShowSwitchClickHandler();
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030004)]
        object ToolbarFloatSwitchClickHandler();
        
        /// <summary>
        /// Sixth in declaration order and at DispId 0x60030005, this member is consistent with the
        /// rule in this interface that the DispId offset equals the declaration position.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030005)]
        object CultureApplyClickHandler();
    }
    
    /// <summary>
    /// DispIds in this interface begin at 0x60030002, not 0x60030000. Late-bound calls use those
    /// numbers, while early-bound calls use declaration order.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("2515BEDB-B030-44A1-A4C0-4ED3ED4B4765")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface _Assistant03ControllerII {
        
        /// <summary>
        /// The bool is passed as VARIANT_BOOL, with true as -1 and false as 0.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030002)]
        object DialogStart([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        /// <summary>
        /// This member takes the same bool-only shape as DialogStart and has the next DispId.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030003)]
        object DialogShow([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        /// <summary>
        /// The four margins go across in Left, Top, Right, Bottom order. All four are int, so
        /// swapped arguments still compile, which means call sites must keep this order. No sign or
        /// range check runs on the managed side.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030004)]
        object ChildMarginSet([System.Runtime.InteropServices.InAttribute()] int Left, [System.Runtime.InteropServices.InAttribute()] int Top, [System.Runtime.InteropServices.InAttribute()] int Right, [System.Runtime.InteropServices.InAttribute()] int Bottom);
    }
    
    /// <summary>
    /// A single-member dual interface whose only DispId is 0x60030003.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("512E92A6-F09E-470B-A892-80769C1918AB")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FHidden | System.Runtime.InteropServices.TypeLibTypeFlags.FNonExtensible | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface _AddressBookControllerII {
        
        /// <summary>
        /// The method takes no arguments, and its result comes back as a VARIANT converted to
        /// object.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030003)]
        object DialogRun();
    }
    
    /// <summary>
    /// ComImport on a class means `new WindowStarterIIClass()` makes the runtime create the COM
    /// object whose CLSID is this GUID. Creation throws COMException when the class is not
    /// registered. FCanCreate marks the class as creatable, and ClassInterfaceType.None means no
    /// extra class interface is generated, so calls go through the implemented interfaces.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("CC97AB4B-459C-4CAA-9D31-187FB0F3426D")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FCanCreate)]
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class WindowStarterIIClass : _WindowStarterII, WindowStarterII {
        /// <summary>
        /// extern combined with InternalCall leaves no managed body; the runtime forwards the call
        /// to the COM object. DispIds run from 0x60030006 to 0x60030013, one per member across
        /// fourteen members.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030006)]
        public virtual extern object WindowCreate([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030007)]
        public virtual extern object WindowShow([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        /// <summary>
        /// Every member of this class has the same bool-in, VARIANT-out shape, so the compiler
        /// cannot catch a call to the wrong one. Each name and DispId has to be checked by hand.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030008)]
        public virtual extern object WindowProperty([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030009)]
        public virtual extern object WindowPlacementDeserialize([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        /// <summary>
        /// The four Baring members occupy DispIds 0x6003000A through 0x6003000D, in the order
        /// Support, Deserialize, Instance, Link.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x6003000A)]
        public virtual extern object BaringSupport([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x6003000B)]
        public virtual extern object BaringDeserialize([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x6003000C)]
        public virtual extern object BaringInstance([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x6003000D)]
        public virtual extern object BaringLink([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        /// <summary>
        /// The Docking members mirror the Baring members one for one, each with a DispId exactly
        /// four higher. For example, BaringLink is 0x6003000D and DockingLink is 0x60030011.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x6003000E)]
        public virtual extern object DockingSupport([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x6003000F)]
        public virtual extern object DockingDeserialize([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030010)]
        public virtual extern object DockingInstance([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030011)]
        public virtual extern object DockingLink([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        /// <summary>
        /// ParentChild and ChildParent are separate members with consecutive DispIds. Both take a
        /// single bool, so swapping them at a call site compiles without warning.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030012)]
        public virtual extern object ParentChild([System.Runtime.InteropServices.InAttribute()] bool yes);
        
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [return: System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.Struct)]
        [System.Runtime.InteropServices.DispIdAttribute(0x60030013)]
        public virtual extern object ChildParent([System.Runtime.InteropServices.InAttribute()] bool yes);
    }
    
    /// <summary>
    /// The GuidAttribute gives the enum a fixed identity in a type library. What actually crosses
    /// COM is the member's 32-bit integer value.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("33516C62-6972-4CD4-8579-6C751C0F79C1")]
    public enum RALDEVIOLicensesEnum {
        
        /// <summary>
        /// Numbering starts at 1. Zero is not a defined license, so default(RALDEVIOLicensesEnum)
        /// matches no member.
        /// </summary>
        licCash = 1,
        
        /// <summary>
        /// The values are not bit flags. For example, licPayment | licReconciliation is 2 | 3 = 3,
        /// which reads back as licReconciliation.
        /// </summary>
        licPayment = 2,
        
        licReconciliation = 3,
        
        licReceipts = 4,
        
        licExportDatas = 5,
        
        licGrouping = 6,
        
        licAutomaticBalancing = 7,
        
        licChangeByBatch = 8,
        
        licPostInPaymentVTS = 9,
        
        licPremiumsCalculation = 10,
        
        licPaymentInterco = 11,
        
        licIntercompanyManagement = 12,
        
        licPostingRules = 13,
        
        licInterfacesBudget = 14,
        
        licStatisticsByEntity = 15,
        
        licDomesticDirectDebits = 16,
        
        licEarlyCredits = 17,
        
        licClientDrafts = 18,
        
        licCommercialTransfers = 19,
        
        licDomesticTransfers = 20,
        
        licInternationalTransfers = 21,
        
        licTreasuryTransfers = 22,
        
        licImportLevel = 23,
        
        licSecurityOptions = 24,
        
        /// <summary>
        /// licLiquidity (25) and licLiquidityStandAlone (45) are separate codes, and checking one
        /// says nothing about the other.
        /// </summary>
        licLiquidity = 25,
        
        licDashBoardConfigurator = 26,
        
        licPeriodicFlows = 27,
        
        licMultiStructure = 28,
        
        licManualRecPreSelect = 29,
        
        licUserField = 30,
        
        licAdvancedSecuritry = 31,
        
        licUserCommentsInReconciliation = 32,
        
        licReportingTool = 33,
        
        licZBAManagment = 34,
        
        licADIMLT = 35,
        
        /// <summary>
        /// licCompanyNumber is 36 here but 0 as cntLicCompanyNumber in the countable enum. Casting
        /// across the two enums therefore gives the wrong result:
        /// (RALDEVIOCountableLicensesEnum)licCompanyNumber yields 36, which matches no countable
        /// member.
        /// </summary>
        licCompanyNumber = 36,
        
        /// <summary>
        /// Likewise, licBankAccountNumber is 37 here but 1 in the countable enum.
        /// </summary>
        licBankAccountNumber = 37,
        
        licCreditLines = 38,
        
        /// <summary>
        /// licFX is 39, while RALDEVIOModule_FX is 11. The two enums share a name root but not
        /// their numbering.
        /// </summary>
        licFX = 39,
        
        licDraftReconciliation = 40,
        
        licFinancialDashboard = 41,
        
        licNetting = 42,
        
        licSpotExchange = 43,
        
        /// <summary>
        /// Value 44 lies inside the contiguous run from 1 to 46, so any range check over that run
        /// includes it.
        /// </summary>
        licDONOTUSEME_AfterThatCodeLicenseWillbeUsedORwhenTaskNeedSeveralLIcense = 44,
        
        licLiquidityStandAlone = 45,
        
        licBRM = 46,
        
        /// <summary>
        /// Values jump from 46 to 49, so 47 and 48 are not members and Enum.IsDefined returns false
        /// for them. The enum has 47 members but a maximum value of 49, so a loop from 1 to 49
        /// meets two undefined values; Enum.GetValues avoids that.
        /// </summary>
        licMirs = 49,
    }
    
    /// <summary>
    /// This enum numbers its members independently of RALDEVIOLicensesEnum even where the names
    /// match.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("5D0CC1D8-0FAE-49C0-83DC-0420CF73D47A")]
    public enum RALDEVIOCountableLicensesEnum {
        
        /// <summary>
        /// Zero is a real member here, so default(RALDEVIOCountableLicensesEnum) means the company
        /// count and not "none".
        /// </summary>
        cntLicCompanyNumber = 0,
        
        /// <summary>
        /// The raw integer 1 means cntLicBankAccountNumber here but licCash in the other licence
        /// enum. An int received from COM has to be read with the enum the parameter is actually
        /// typed as.
        /// </summary>
        cntLicBankAccountNumber = 1,
    }
    
    /// <summary>
    /// This enum is not a flags enum. For example, RALDEVIOModule_BANK | RALDEVIOModule_CASH is 2 |
    /// 3 = 3, which reads back as CASH alone.
    /// </summary>
    [System.Runtime.InteropServices.GuidAttribute("D68D6E0E-F3A7-4B28-A664-7C1C68F2C8A8")]
    public enum RALDEVIOModules {
        
        /// <summary>
        /// Modules start at 0, so default(RALDEVIOModules) is RALDEVIOModule_ADI and not "no module".
        /// </summary>
        RALDEVIOModule_ADI = 0,
        
        RALDEVIOModule_ADMIN = 1,
        
        RALDEVIOModule_BANK = 2,
        
        RALDEVIOModule_CASH = 3,
        
        RALDEVIOModule_COLLECTION = 4,
        
        RALDEVIOModule_MARKET = 5,
        
        RALDEVIOModule_PAYMENT = 6,
        
        RALDEVIOModule_RECONCILIATION = 7,
        
        RALDEVIOModule_SETUP = 8,
        
        RALDEVIOModule_GL = 9,
        
        RALDEVIOModule_REPORTING = 10,
        
        /// <summary>
        /// Values jump from 11 to 14, so 12 and 13 are not members.
        /// </summary>
        RALDEVIOModule_FX = 11,
        
        RALDEVIOModule_RECDRAFTS = 14,
        
        /// <summary>
        /// After 15, the values jump to 17, so 16 is also undefined.
        /// </summary>
        RALDEVIOModule_LIQUIDIDTY = 15,
        
        RALDEVIOModule_NETTING = 17,
        
        /// <summary>
        /// RALDEVIOModule_BRM is 18 here, while licBRM is 46 in the licence enum.
        /// </summary>
        RALDEVIOModule_BRM = 18,
        
        /// <summary>
        /// NONE is 1024, far outside the 0–18 range of the other members. Because an unset field
        /// reads as ADI, code that needs "no module" must assign and compare NONE explicitly.
        /// </summary>
        RALDEVIOModule_NONE = 1024,
    }
}
