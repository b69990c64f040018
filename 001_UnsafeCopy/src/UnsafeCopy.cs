/*
 * Copies consecutive floats or doubles from the memory starting at Source to the memory starting
 * at Destination, one element at a time. The element count comes from a byte length.
 */
namespace UnsafeCopy
{
    public class UnsafeCopy
    {

        public unsafe static void CopyMemorySingle(ref float Source, ref float Destination, uint ByteCount)
        {
            // Integer division drops any partial element, so a ByteCount of 10 copies 2 floats.
            uint ElementCount = ByteCount/4u;
            // Pinning stops the garbage collector from moving either location while the pointers
            // are in use.
            fixed (float* src_ptr = &Source)
            fixed (float* dest_ptr = &Destination)
            {
                for (uint i = 0; i < ElementCount; ++i)
                {
                    unchecked
                    {
                        *(dest_ptr + i) = *(src_ptr + i);
                    }


                }

            }
        }

        public unsafe static void CopyMemoryDouble(ref double Source, ref double Destination, uint ByteCount)
        {
            // A ByteCount of 20 copies 2 doubles and ignores the remaining 4 bytes.
            uint ElementCount = ByteCount / 8u;
            fixed (double* src_ptr = &Source)
            fixed (double* dest_ptr = &Destination)
            {
                for (uint i = 0; i < ElementCount; ++i)
                {
                    unchecked
                    {
                        *(dest_ptr + i) = *(src_ptr + i);
                    }


                }

            }
        }

    }
}
