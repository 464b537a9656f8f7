/*
 * Mirrors a native exception_ptr as an opaque 8-byte value and passes its copying and destruction
 * to native helpers through raw pointers.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace std
{
    /// <summary>
    /// Size 8 makes the managed struct take the same space as the native object it stands for.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Size = 8)]
    [NativeCppClass]
    internal struct exception_ptr
    {
        [SpecialName]
        public unsafe static void Copy(exception_ptr* target, exception_ptr* source)
        {
            Module1.__ExceptionPtrCopy((void*)target, (void*)source);
        }

        [SpecialName]
        public unsafe static void Destroy(exception_ptr* target)
        {
            Module1.__ExceptionPtrDestroy((void*)target);
        }
    }
}
