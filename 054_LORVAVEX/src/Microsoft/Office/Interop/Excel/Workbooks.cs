/*
 * Declares the Close and Open members of Excel's Workbooks collection as an embedded interop
 * interface identified by its Guid, so a program can open a file into a Workbook and close the
 * workbooks it holds.
 */
namespace Microsoft.Office.Interop.Excel
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("000208DB-0000-0000-C000-000000000046")]
    [TypeIdentifier, DefaultMember("_Default")]
    [ComImport]
    public interface Workbooks : IEnumerable
    {
        /// <summary>
        /// LCIDConversion(0) makes the runtime pass the caller's locale ID as the first unmanaged
        /// argument, although the managed method takes none.
        /// </summary>
        [DispId(0x115), LCIDConversion(0), MethodImpl(MethodImplOptions.InternalCall)]
        void Close();
        /// <summary>
        /// Filename is the only required argument; the other 14 are optional Variants, sent as
        /// missing when omitted. LCIDConversion(0xf) places the locale ID after all 15 managed
        /// parameters, so adding, removing or reordering a parameter would shift it to the wrong
        /// slot.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x783), LCIDConversion(0xf)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Workbook Open([In, MarshalAs(UnmanagedType.BStr)] string Filename, [In, MarshalAs(UnmanagedType.Struct), Optional] object UpdateLinks, [Optional, MarshalAs(UnmanagedType.Struct), In] object ReadOnly, [Optional, In, MarshalAs(UnmanagedType.Struct)] object Format, [Optional, In, MarshalAs(UnmanagedType.Struct)] object Password, [In, MarshalAs(UnmanagedType.Struct), Optional] object WriteResPassword, [MarshalAs(UnmanagedType.Struct), In, Optional] object IgnoreReadOnlyRecommended, [Optional, MarshalAs(UnmanagedType.Struct), In] object Origin, [MarshalAs(UnmanagedType.Struct), Optional, In] object Delimiter, [In, MarshalAs(UnmanagedType.Struct), Optional] object Editable, [MarshalAs(UnmanagedType.Struct), In, Optional] object Notify, [MarshalAs(UnmanagedType.Struct), In, Optional] object Converter, [MarshalAs(UnmanagedType.Struct), Optional, In] object AddToMru, [In, MarshalAs(UnmanagedType.Struct), Optional] object Local, [Optional, MarshalAs(UnmanagedType.Struct), In] object CorruptLoad);
    }
}
