/*
 * Declares managed proxies for COM classes, plus the data records and error codes that travel with
 * them. Each ComImport class is a runtime-callable wrapper: `new` on it asks COM to create the
 * object registered under its Guid. Each extern method is supplied by the runtime, which forwards
 * the call to that object through the interfaces the class lists and marshals the result back as a
 * VARIANT boxed in object. The classes come as six Control/Handler pairs, and every Handler shares
 * five leading members at the same DispIds. The structs hold no logic; their field order, widths
 * and Pack=4 packing fix the byte layout native code reads.
 */
namespace ScInterop
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ClassInterface(None) stops the runtime from generating a class interface, so callers reach
    /// ViewControlRefresh through the two interfaces listed here. FCanCreate marks the type as
    /// creatable, so a plain `new` instantiates the COM object behind this Guid.
    /// </summary>
    [ComImport, Guid("439b7db9-9f59-4f05-9e4c-9069c784d148"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None)]
    public class Bar02TbrFind01Control01IIClass : _Bar02TbrFind01Control01II, Bar02TbrFind01Control01II
    {
        /// <summary>
        /// The body comes from the runtime, not from managed code. The call goes to the COM object,
        /// and the returned VARIANT arrives as object, so callers must cast or test its type. A COM
        /// failure HRESULT surfaces as an exception here.
        /// </summary>
        [DispId(0x60010000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ViewControlRefresh();
    }

    /// <summary>
    /// Carries eleven dispatch members, numbered 0x60010000 through 0x6001000a in declaration
    /// order. Late-bound callers locate a member by its DispId rather than its name. Moving a
    /// DispId to another method, or duplicating one, therefore sends calls to the wrong member.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), Guid("134cc85e-1993-40ce-b992-5557e515a357"), ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class Bar02TbrFind01Handler01IIClass : _Bar02TbrFind01Handler01II, Bar02TbrFind01Handler01II
    {
        /// <summary>
        /// The int is marshaled by value, as [In] says, and is not range-checked on the managed
        /// side. Any id is handed to the COM object as is, and whatever it returns comes back as a
        /// VARIANT.
        /// </summary>
        [DispId(0x60010000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object FunctionByIdBeg([In] int FunctionId);
        /// <summary>
        /// Pairs with FunctionByIdBeg: same id type, same VARIANT result, next DispId. The order in
        /// which the two must be called is not enforced by this wrapper.
        /// </summary>
        [DispId(0x60010001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object FunctionByIdEnd([In] int FunctionId);
        /// <summary>
        /// This member and the two after it occupy DispIds 0x60010002 to 0x60010004 in every
        /// Handler class in this namespace. Code written against one handler's numbering therefore
        /// finds these three at the same ids in the others.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010002)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ToolbarDummy01ClickHandler();
        [DispId(0x60010003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ToolbarShowSwitchClickHandler();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010004)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ToolbarFloatSwitchClickHandler();
        /// <summary>
        /// From this DispId on, the members are specific to this class, continuing the numbering
        /// after the five shared members.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010005)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object FindPreviousClickHandler();
        [DispId(0x60010006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object FindNextClickHandler();
        [DispId(0x60010007), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object FindAllClickHandler();
        [DispId(0x60010008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ReplacePreviousClickHandler();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010009)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ReplaceNextClickHandler();
        /// <summary>
        /// The last DispId in this class. A new member would need an id that is not already taken
        /// here.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6001000a)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ReplaceAllClickHandler();
    }

    /// <summary>
    /// Same shape as the other Control classes: one ViewControlRefresh at DispId 0x60010000,
    /// differing only in CLSID and listed interfaces. The Guid alone picks which registered COM
    /// object `new` creates.
    /// </summary>
    [ComImport, Guid("2b1a7d62-ba67-4c46-841f-f065c6b85e44"), TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None)]
    public class Bar02TbrMessage01Control01IIClass : _Bar02TbrMessage01Control01II, Bar02TbrMessage01Control01II
    {
        [DispId(0x60010000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ViewControlRefresh();
    }

    /// <summary>
    /// Has only the five members common to all Handler classes, with no class-specific click
    /// methods. Its numbering stops at 0x60010004.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None), Guid("66cd6e55-dc85-430c-994c-c7726ad7b36a")]
    public class Bar02TbrMessage01Handler01IIClass : _Bar02TbrMessage01Handler01II, Bar02TbrMessage01Handler01II
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010000)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object FunctionByIdBeg([In] int FunctionId);
        [DispId(0x60010001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object FunctionByIdEnd([In] int FunctionId);
        [DispId(0x60010002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ToolbarDummy01ClickHandler();
        [DispId(0x60010003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ToolbarShowSwitchClickHandler();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010004)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ToolbarFloatSwitchClickHandler();
    }

    /// <summary>
    /// A one-member Control proxy. Each Control class is a separate type with its own Guid, so an
    /// instance of one cannot be cast to another.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), Guid("ea35dbbe-7c1d-4b7a-9b19-c527a1c784c0"), ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class Bar02TbrOlap01Control01IIClass : _Bar02TbrOlap01Control01II, Bar02TbrOlap01Control01II
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010000)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ViewControlRefresh();
    }

    /// <summary>
    /// The largest Handler here, with twelve members. Seven class-specific handlers follow the
    /// shared five and run up to DispId 0x6001000b.
    /// </summary>
    [Guid("166bb933-deb4-43e5-ab23-3c7c6bf47001"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), ComImport]
    public class Bar02TbrOlap01Handler01IIClass : _Bar02TbrOlap01Handler01II, Bar02TbrOlap01Handler01II
    {
        [DispId(0x60010000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object FunctionByIdBeg([In] int FunctionId);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010001)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object FunctionByIdEnd([In] int FunctionId);
        [DispId(0x60010002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ToolbarDummy01ClickHandler();
        [DispId(0x60010003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ToolbarShowSwitchClickHandler();
        [DispId(0x60010004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ToolbarFloatSwitchClickHandler();
        /// <summary>
        /// The seven Layout members run from DispId 0x60010005 to 0x6001000b. Inserting one in the
        /// middle would shift every later id and break existing late-bound callers.
        /// </summary>
        [DispId(0x60010005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object LayoutApplyClickHandler();
        [DispId(0x60010006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object LayoutAddClickHandler();
        [DispId(0x60010007), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object LayoutDeleteClickHandler();
        [DispId(0x60010008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object LayoutModifyClickHandler();
        [DispId(0x60010009), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object LayoutSaveClickHandler();
        [DispId(0x6001000a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object LayoutMeasureClickHandler();
        [DispId(0x6001000b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object LayoutFactClickHandler();
    }

    /// <summary>
    /// A Control proxy whose only member is ViewControlRefresh. It is created through the Guid on
    /// this declaration.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None), Guid("26cd4617-152b-45fd-aa3b-5bfb78854886"), ComImport]
    public class Bar02TbrPage01Control01IIClass : _Bar02TbrPage01Control01II, Bar02TbrPage01Control01II
    {
        [DispId(0x60010000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ViewControlRefresh();
    }

    /// <summary>
    /// Adds five Page click members after the shared five, at DispIds 0x60010005 to 0x60010009.
    /// </summary>
    [Guid("0e7a431a-012e-490c-90aa-cebded1c20bb"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), ComImport]
    public class Bar02TbrPage01Handler01IIClass : _Bar02TbrPage01Handler01II, Bar02TbrPage01Handler01II
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010000)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object FunctionByIdBeg([In] int FunctionId);
        [DispId(0x60010001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object FunctionByIdEnd([In] int FunctionId);
        [DispId(0x60010002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ToolbarDummy01ClickHandler();
        [DispId(0x60010003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ToolbarShowSwitchClickHandler();
        [DispId(0x60010004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ToolbarFloatSwitchClickHandler();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010005)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object PageApplyClickHandler();
        [DispId(0x60010006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object PagePreviousClickHandler();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010007)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object PageNextClickHandler();
        [DispId(0x60010008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object PageFirstClickHandler();
        [DispId(0x60010009), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object PageLastClickHandler();
    }

    /// <summary>
    /// A Control proxy with one refresh member. Its result, like every method result in this
    /// namespace, is an object holding a marshaled VARIANT.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("6c154e78-5ed7-4cef-8291-b04dd6295376"), ComImport, ClassInterface(ClassInterfaceType.None)]
    public class Bar02TbrSearch01Control01IIClass : _Bar02TbrSearch01Control01II, Bar02TbrSearch01Control01II
    {
        [DispId(0x60010000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ViewControlRefresh();
    }

    /// <summary>
    /// Adds two Search click members, at 0x60010005 and 0x60010006, after the shared block.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), Guid("d948b68d-9204-4c17-a222-e3ad43e39da9"), TypeLibType(TypeLibTypeFlags.FCanCreate), ComImport]
    public class Bar02TbrSearch01Handler01IIClass : _Bar02TbrSearch01Handler01II, Bar02TbrSearch01Handler01II
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010000)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object FunctionByIdBeg([In] int FunctionId);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010001)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object FunctionByIdEnd([In] int FunctionId);
        [DispId(0x60010002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ToolbarDummy01ClickHandler();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010003)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ToolbarShowSwitchClickHandler();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010004)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ToolbarFloatSwitchClickHandler();
        [DispId(0x60010005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object SearchAddClickHandler();
        [DispId(0x60010006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object SearchSwitchClickHandler();
    }

    /// <summary>
    /// A Control proxy for its own CLSID. Apart from the Guid and interfaces, its member list
    /// matches the other Control classes.
    /// </summary>
    [Guid("209925b4-036c-4d45-9b9e-f4a647ce9ffc"), ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None)]
    public class Bar02TbrZoom01Control01IIClass : _Bar02TbrZoom01Control01II, Bar02TbrZoom01Control01II
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010000)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ViewControlRefresh();
    }

    /// <summary>
    /// Adds three Zoom click members, at DispIds 0x60010005 to 0x60010007, after the shared block.
    /// </summary>
    [ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate), ClassInterface(ClassInterfaceType.None), Guid("a0402310-dc84-4469-87d1-f7f1516bc441")]
    public class Bar02TbrZoom01Handler01IIClass : _Bar02TbrZoom01Handler01II, Bar02TbrZoom01Handler01II
    {
        [DispId(0x60010000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object FunctionByIdBeg([In] int FunctionId);
        [DispId(0x60010001), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object FunctionByIdEnd([In] int FunctionId);
        [DispId(0x60010002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ToolbarDummy01ClickHandler();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010003)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ToolbarShowSwitchClickHandler();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010004)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ToolbarFloatSwitchClickHandler();
        [DispId(0x60010005), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ZoomApplyClickHandler();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60010006)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ZoomMinusClickHandler();
        [DispId(0x60010007), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ZoomPlusClickHandler();
    }

    /// <summary>
    /// Sequential layout keeps fields in declaration order, and Pack=4 caps alignment at four
    /// bytes. The four ints fill offsets 0–16, and the two BSTR pointers follow at 16. That gives
    /// 24 bytes in a 32-bit process and 32 in a 64-bit one. The Guid identifies this record type to
    /// COM when it is passed as a user-defined type.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack=4), Guid("0bb17135-6349-41b9-9242-e72d3a09f662")]
    public struct BasicEquivalent
    {
        /// <summary>
        /// Four 32-bit ints, packed with no padding between them. Their meanings are set by the COM
        /// side, and this struct does no validation.
        /// </summary>
        public int equivalentID;
        public int valueType;
        public int functionalType;
        public int functionalTypePair;
        /// <summary>
        /// Marshaled as a BSTR, a length-prefixed COM string allocated by the marshaler. A null
        /// string becomes a null BSTR pointer.
        /// </summary>
        [MarshalAs(UnmanagedType.BStr)]
        public string pairValueCaption;
        [MarshalAs(UnmanagedType.BStr)]
        public string description;
    }

    /// <summary>
    /// Field order must match the native record exactly. Moving a short next to a different field
    /// changes where padding falls, and so every later offset. In a 32-bit process this struct is
    /// 52 bytes; with 8-byte pointers under Pack=4 it is 76.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack=4), Guid("f96f2a4d-39b8-41a2-9a16-dd6c0986bf3c")]
    public struct BasicFieldIop
    {
        [MarshalAs(UnmanagedType.BStr)]
        public string code;
        public int type;
        public int functionalType;
        [MarshalAs(UnmanagedType.BStr)]
        public string description;
        public int maxLen;
        [MarshalAs(UnmanagedType.BStr)]
        public string defaultParsingRule;
        /// <summary>
        /// The four flags are 16-bit shorts, two bytes each, packed back to back at 32-bit offsets
        /// 24–32. Retyping any of them as bool would make it a 4-byte BOOL by default and move
        /// every field after it.
        /// </summary>
        public short isMandatory;
        public short isUDF;
        public short isCustomizable;
        public short isHidden;
        [MarshalAs(UnmanagedType.BStr)]
        public string dbFieldName;
        public int lineNumber;
        /// <summary>
        /// A lone short followed by a pointer. Pack=4 adds two padding bytes here, so in 32-bit the
        /// field sits at 40–42 and terminator starts at 44.
        /// </summary>
        public short varLength;
        [MarshalAs(UnmanagedType.BStr)]
        public string terminator;
        [MarshalAs(UnmanagedType.BStr)]
        public string positionBase;
    }

    /// <summary>
    /// With Pack=4 in a 64-bit process, defaultValue sits at offset 4, directly after the int ID.
    /// Default packing would push it to 8. The short isCustomizable is then followed by two padding
    /// bytes before title.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack=4), Guid("c77e08d3-d779-466d-bfdb-a426aa88f8a6")]
    public struct BasicProperty
    {
        public int ID;
        [MarshalAs(UnmanagedType.BStr)]
        public string defaultValue;
        public short isCustomizable;
        [MarshalAs(UnmanagedType.BStr)]
        public string title;
        [MarshalAs(UnmanagedType.BStr)]
        public string description;
        /// <summary>
        /// An untyped System.Array declared without a MarshalAs. The runtime's default array
        /// marshaling decides its native form. Element type and count are not fixed by this
        /// declaration.
        /// </summary>
        public Array possibleValues;
    }

    /// <summary>
    /// Three BSTR pointers come first. In 32-bit they fill 0–12, isSingle takes 12–14, and two
    /// padding bytes bring ruleType to 16. The two captions follow at 20–28, and hideContent ends
    /// the data at 30. The size rounds up to 32.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack=4), Guid("9b63ece5-1672-4a40-9ab9-a31a98c1c11a")]
    public struct BasicRule
    {
        [MarshalAs(UnmanagedType.BStr)]
        public string ruleID;
        [MarshalAs(UnmanagedType.BStr)]
        public string description;
        [MarshalAs(UnmanagedType.BStr)]
        public string parsingRule;
        /// <summary>
        /// A 16-bit short, not bool. Values other than 0 and 1 pass through unchanged, and their
        /// meaning is set by the COM side.
        /// </summary>
        public short isSingle;
        public int ruleType;
        [MarshalAs(UnmanagedType.BStr)]
        public string ruleCaption;
        [MarshalAs(UnmanagedType.BStr)]
        public string contextCaption;
        /// <summary>
        /// The final field. Pack=4 pads the struct out to a multiple of four bytes after it, so
        /// arrays of BasicRule keep every element aligned.
        /// </summary>
        public short hideContent;
    }

    /// <summary>
    /// The values are fixed numbers that must match what the COM side reports. Renumbering a member
    /// would break comparisons against error codes it returns.
    /// </summary>
    [Guid("6bb8862e-0106-4070-82fa-17c1348f5228")]
    public enum BusinessObjectsErrorCodes
    {
        /// <summary>
        /// The three members take 0x222e, 0x222f and 0x2230, with no other members between them.
        /// </summary>
        cStrErrBusinessObjectsWrongType = 0x222e,
        cStrErrBusinessObjectsWrongAction = 0x222f,
        cStrErrBusinessObjectsNoObject = 0x2230
    }
}
