/*
 * Defines a set of small record types, one per named message exchange, and each bundles a uint
 * value, a pointer-sized handle and two delegate slots whose types come from class_CALLBACK. The
 * enclosing class holds no fields of its own. It only groups the nested structs, which are reached
 * as class_struct.TS1F3_save and so on without creating an instance. Most names follow one
 * pattern: a struct named for S and odd F holds callback types whose names carry F+1, so
 * TS1F3_save pairs with callback_S1F4 and TS10F5_save with callback_S10F6. A few entries break the
 * pattern by using the shared callback_ack types, by using send-request types, or by carrying one
 * extra uint field.
 */
using System;

namespace CYVADOR
{
    /// <summary>
    /// Acts only as a container. All members are nested value types, so the class carries no state,
    /// and nothing needs to be initialized or shared between instances.
    /// </summary>
    public class class_struct
    {
        /// <summary>
        /// The empty constructor gives an object with nothing in it, because the nested structs are
        /// type declarations and not instance fields. Code never needs an instance to use them.
        /// </summary>
        public class_struct()
        {
        }
        /// <summary>
        /// This acknowledgement slot is named for no numbered exchange and uses callback_ack and
        /// callback_ack_ptr, the same pair used by TS2F35_save and TS6F1_save. As a struct with
        /// public mutable fields, it is copied whole on assignment. Changing a field on a copy
        /// taken from an array element, list indexer or property leaves the stored original
        /// unchanged, but both copies still share the same delegate objects.
        /// </summary>
        public struct  TTYPE_ACK_save
        {
            /// <summary>
            /// This unsigned 32-bit value has no constructor to set it, so a default-constructed
            /// struct holds 0 here. Code reading it cannot tell an unset slot from one deliberately
            /// set to 0.
            /// </summary>
            public uint                     upara;
            /// <summary>
            /// This pointer-sized handle defaults to IntPtr.Zero. It is 8 bytes in a 64-bit process
            /// and 4 in a 32-bit one, so its value cannot be stored in upara or any other uint
            /// without losing the upper half on 64-bit.
            /// </summary>
            public IntPtr                   cb_ptr;
            /// <summary>
            /// Holds a delegate of type class_CALLBACK.callback_ack and is null until assigned.
            /// Invoking it while null throws NullReferenceException, so a caller has to test it
            /// first or use ?.Invoke.
            /// </summary>
            public class_CALLBACK.callback_ack         callback_app;
            /// <summary>
            /// This second delegate slot has its own type and is independent of callback_app.
            /// Nothing in the struct requires one, both or neither to be set, so any code that
            /// dispatches through these fields must check each one separately.
            /// </summary>
            public class_CALLBACK.callback_ack_ptr     callback_class;
        };
        /// <summary>
        /// Starts the S10 entries: F1, F3 and F5 pair with callback types for F2, F4 and F6 by the
        /// odd-to-next-even naming rule. Like every struct here, it has only the implicit
        /// parameterless constructor, so each field has to be assigned individually, for example in
        /// an object initializer.
        /// </summary>
        public struct  TS10F1_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            /// <summary>
            /// Its delegate type is callback_S10F2 rather than callback_ack. A handler written for
            /// TTYPE_ACK_save cannot be stored here unless the two delegate types happen to share a
            /// signature and are converted explicitly, because C# does not convert between distinct
            /// delegate types implicitly.
            /// </summary>
            public class_CALLBACK.callback_S10F2         callback_app;
            public class_CALLBACK.callback_S10F2_ptr     callback_class;
        };
        public struct  TS10F3_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S10F4         callback_app;
            public class_CALLBACK.callback_S10F4_ptr     callback_class;
        };
        public struct  TS10F5_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S10F6         callback_app;
            public class_CALLBACK.callback_S10F6_ptr     callback_class;
        };
        /// <summary>
        /// The two S14 entries are declared F11 before F9. Position has no effect, because each
        /// struct is referred to by its own name and never by order.
        /// </summary>
        public struct  TS14F11_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S14F12         callback_app;
            public class_CALLBACK.callback_S14F12_ptr     callback_class;
        };
        public struct  TS14F9_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S14F10         callback_app;
            public class_CALLBACK.callback_S14F10_ptr     callback_class;
        };
        /// <summary>
        /// The S15 entries run F13, F17, then F3 through F9 in steps of two, so the declaration
        /// order is not numeric. To check whether a given F already has a struct, search by name
        /// rather than reading down the list.
        /// </summary>
        public struct  TS15F13_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S15F14         callback_app;
            public class_CALLBACK.callback_S15F14_ptr     callback_class;
        };
        public struct  TS15F17_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S15F18         callback_app;
            public class_CALLBACK.callback_S15F18_ptr     callback_class;
        };
        public struct  TS15F3_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S15F4         callback_app;
            public class_CALLBACK.callback_S15F4_ptr     callback_class;
        };
        public struct  TS15F5_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S15F6         callback_app;
            public class_CALLBACK.callback_S15F6_ptr     callback_class;
        };
        public struct  TS15F7_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S15F8         callback_app;
            public class_CALLBACK.callback_S15F8_ptr     callback_class;
        };
        public struct  TS15F9_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S15F10         callback_app;
            public class_CALLBACK.callback_S15F10_ptr     callback_class;
        };
        /// <summary>
        /// The S16 entries also run out of numeric order, with F5 last. Each keeps the four
        /// standard fields with callbacks for the next even F, for example TS16F27_save with
        /// callback_S16F28.
        /// </summary>
        public struct  TS16F11_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S16F12         callback_app;
            public class_CALLBACK.callback_S16F12_ptr     callback_class;
        };
        public struct  TS16F15_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S16F16         callback_app;
            public class_CALLBACK.callback_S16F16_ptr     callback_class;
        };
        public struct  TS16F17_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S16F18         callback_app;
            public class_CALLBACK.callback_S16F18_ptr     callback_class;
        };
        public struct  TS16F19_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S16F20         callback_app;
            public class_CALLBACK.callback_S16F20_ptr     callback_class;
        };
        public struct  TS16F21_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S16F22         callback_app;
            public class_CALLBACK.callback_S16F22_ptr     callback_class;
        };
        public struct  TS16F27_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S16F28         callback_app;
            public class_CALLBACK.callback_S16F28_ptr     callback_class;
        };
        public struct  TS16F5_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S16F6         callback_app;
            public class_CALLBACK.callback_S16F6_ptr     callback_class;
        };
        /// <summary>
        /// The S1 entries cover F3, F11, F15 and F17 and follow the same four-field layout. Adding
        /// an entry for another F means copying this shape and naming the callbacks for F+1.
        /// </summary>
        public struct  TS1F11_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S1F12         callback_app;
            public class_CALLBACK.callback_S1F12_ptr     callback_class;
        };
        public struct  TS1F15_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S1F16         callback_app;
            public class_CALLBACK.callback_S1F16_ptr     callback_class;
        };
        public struct  TS1F17_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S1F18         callback_app;
            public class_CALLBACK.callback_S1F18_ptr     callback_class;
        };
        public struct  TS1F3_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S1F4         callback_app;
            public class_CALLBACK.callback_S1F4_ptr     callback_class;
        };
        /// <summary>
        /// The S2 group is the largest here, running F13 through F49. All of its entries follow the
        /// F+1 naming rule except TS2F35_save.
        /// </summary>
        public struct  TS2F13_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S2F14         callback_app;
            public class_CALLBACK.callback_S2F14_ptr     callback_class;
        };
        public struct  TS2F15_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S2F16         callback_app;
            public class_CALLBACK.callback_S2F16_ptr     callback_class;
        };
        public struct  TS2F17_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S2F18         callback_app;
            public class_CALLBACK.callback_S2F18_ptr     callback_class;
        };
        public struct  TS2F23_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S2F24         callback_app;
            public class_CALLBACK.callback_S2F24_ptr     callback_class;
        };
        public struct  TS2F29_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S2F30         callback_app;
            public class_CALLBACK.callback_S2F30_ptr     callback_class;
        };
        public struct  TS2F31_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S2F32         callback_app;
            public class_CALLBACK.callback_S2F32_ptr     callback_class;
        };
        public struct  TS2F33_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S2F34         callback_app;
            public class_CALLBACK.callback_S2F34_ptr     callback_class;
        };
        /// <summary>
        /// Breaks the naming rule inside the S2 group. Instead of a callback_S2F36 pair, it reuses
        /// callback_ack and callback_ack_ptr, so a delegate stored in TTYPE_ACK_save or TS6F1_save
        /// has exactly the type this slot accepts.
        /// </summary>
        public struct  TS2F35_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_ack         callback_app;
            public class_CALLBACK.callback_ack_ptr     callback_class;
        };
        public struct  TS2F37_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S2F38         callback_app;
            public class_CALLBACK.callback_S2F38_ptr     callback_class;
        };
        public struct  TS2F41_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S2F42         callback_app;
            public class_CALLBACK.callback_S2F42_ptr     callback_class;
        };
        public struct  TS2F43_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S2F44         callback_app;
            public class_CALLBACK.callback_S2F44_ptr     callback_class;
        };
        public struct  TS2F45_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S2F46         callback_app;
            public class_CALLBACK.callback_S2F46_ptr     callback_class;
        };
        public struct  TS2F47_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S2F48         callback_app;
            public class_CALLBACK.callback_S2F48_ptr     callback_class;
        };
        public struct  TS2F49_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S2F50         callback_app;
            public class_CALLBACK.callback_S2F50_ptr     callback_class;
        };
        /// <summary>
        /// The S3 entries (F17 and F23 through F27) keep the standard four fields and the F+1
        /// callback rule.
        /// </summary>
        public struct  TS3F17_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S3F18         callback_app;
            public class_CALLBACK.callback_S3F18_ptr     callback_class;
        };
        public struct  TS3F23_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S3F24         callback_app;
            public class_CALLBACK.callback_S3F24_ptr     callback_class;
        };
        public struct  TS3F25_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S3F26         callback_app;
            public class_CALLBACK.callback_S3F26_ptr     callback_class;
        };
        public struct  TS3F27_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S3F28         callback_app;
            public class_CALLBACK.callback_S3F28_ptr     callback_class;
        };
        /// <summary>
        /// The S5 entries pair F1, F3 and F5 with callbacks for F2, F4 and F6.
        /// </summary>
        public struct  TS5F1_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S5F2         callback_app;
            public class_CALLBACK.callback_S5F2_ptr     callback_class;
        };
        public struct  TS5F3_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S5F4         callback_app;
            public class_CALLBACK.callback_S5F4_ptr     callback_class;
        };
        public struct  TS5F5_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S5F6         callback_app;
            public class_CALLBACK.callback_S5F6_ptr     callback_class;
        };
        /// <summary>
        /// This struct is one of only two that carry a fifth field. The extra uint sits between
        /// upara and cb_ptr, so field-by-field code written against the four-field shape must also
        /// handle it here.
        /// </summary>
        public struct  TS6F11_save
        {
            public uint                     upara;
            /// <summary>
            /// This second uint exists only in this struct. With no constructor it starts at 0, the
            /// same as upara, so an entry built without setting it cannot be told apart from one
            /// deliberately set to 0.
            /// </summary>
            public uint                     ceid;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S6F12         callback_app;
            public class_CALLBACK.callback_S6F12_ptr     callback_class;
        };
        public struct  TS6F15_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S6F16         callback_app;
            public class_CALLBACK.callback_S6F16_ptr     callback_class;
        };
        /// <summary>
        /// The other five-field struct. Its extra uint, rpid, takes the same position after upara.
        /// </summary>
        public struct  TS6F19_save
        {
            public uint                     upara;
            /// <summary>
            /// Present only in this struct and independent of upara. Both default to 0, and nothing
            /// here ties one value to the other.
            /// </summary>
            public uint                     rpid;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S6F20         callback_app;
            public class_CALLBACK.callback_S6F20_ptr     callback_class;
        };
        /// <summary>
        /// Another exception to the F+1 rule: it holds the shared ack delegate types instead of a
        /// callback_S6F2 pair, matching TTYPE_ACK_save and TS2F35_save.
        /// </summary>
        public struct  TS6F1_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_ack         callback_app;
            public class_CALLBACK.callback_ack_ptr     callback_class;
        };
        public struct  TS6F23_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S6F24         callback_app;
            public class_CALLBACK.callback_S6F24_ptr     callback_class;
        };
        /// <summary>
        /// The S7 entries are listed out of numeric order, with F1, F3 and F5 after F17 through
        /// F29. All of them follow the four-field shape.
        /// </summary>
        public struct  TS7F17_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S7F18         callback_app;
            public class_CALLBACK.callback_S7F18_ptr     callback_class;
        };
        public struct  TS7F19_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S7F20         callback_app;
            public class_CALLBACK.callback_S7F20_ptr     callback_class;
        };
        public struct  TS7F1_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S7F2         callback_app;
            public class_CALLBACK.callback_S7F2_ptr     callback_class;
        };
        public struct  TS7F23_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S7F24         callback_app;
            public class_CALLBACK.callback_S7F24_ptr     callback_class;
        };
        public struct  TS7F25_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S7F26         callback_app;
            public class_CALLBACK.callback_S7F26_ptr     callback_class;
        };
        public struct  TS7F27_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S7F28         callback_app;
            public class_CALLBACK.callback_S7F28_ptr     callback_class;
        };
        public struct  TS7F29_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S7F30         callback_app;
            public class_CALLBACK.callback_S7F30_ptr     callback_class;
        };
        public struct  TS7F3_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S7F4         callback_app;
            public class_CALLBACK.callback_S7F4_ptr     callback_class;
        };
        public struct  TS7F5_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_S7F6         callback_app;
            public class_CALLBACK.callback_S7F6_ptr     callback_class;
        };
        /// <summary>
        /// The last entry and the only one whose delegates are neither numbered nor ack types. Its
        /// callback_send_request and callback_send_request_ptr slots mean that a handler for any
        /// numbered reply type cannot be stored here.
        /// </summary>
        public struct  TSendReq_save
        {
            public uint                     upara;
            public IntPtr                   cb_ptr;
            public class_CALLBACK.callback_send_request         callback_app;
            public class_CALLBACK.callback_send_request_ptr     callback_class;
        };
    }
}
