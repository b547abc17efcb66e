/*
 * Provides the low-level plumbing for native containers: C runtime externs, typed raw allocation
 * that checks a count limit and routes by byte size, size limits, pointer views and swaps, and
 * frees with fixed byte sizes. Most methods take a raw pointer and either return it, reinterpret
 * it as another struct type at the same address, or read or write its first 8 bytes as a stored
 * address. Allocation multiplies a checked count by the element size and picks lxy or @new
 * depending on whether the result reaches 4096 bytes. A few float geometry helpers compare values
 * against tolerances, clamp a point onto a segment and measure distance with sqrtf, working in
 * double and rounding to float.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security;
#nullable disable

internal partial class Module1
{
    /// <summary>
    /// Single-precision square root from the C runtime, called with the Cdecl convention. PointDistance
    /// passes it a sum of squares, which is never negative.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged)]
    [DllImport("msvcrt.dll", EntryPoint="sqrtf", SetLastError=true, CallingConvention=CallingConvention.Cdecl)]
    internal static extern float sqrtf(float value);

    /// <summary>
    /// Frees memory together with its byte count. Each caller passes the fixed size of its element
    /// type.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    internal static extern unsafe void delete(void* pointer, ulong size);

    /// <summary>
    /// Used by ozb, ozq and ozs, which pass a range of CM.Piket* slots as first and last and the
    /// sought CM.Piket* itself converted to a 64-bit integer; each casts the returned pointer back
    /// to CM.Piket**.
    /// </summary>
    [SuppressUnmanagedCodeSecurity]
    [MethodImpl(MethodImplOptions.Unmanaged | MethodImplOptions.PreserveSig)]
    internal static extern unsafe void* __std_find_trivial_8(void* first, void* last, ulong value);

    internal static unsafe CM.Piket** Allocate(std.up* self, ulong _Count) {
        // 2305843009213693951 times 8 is 18446744073709551608, the largest multiple of 8 that fits
        // in a ulong, so counts at or below this bound cannot wrap in the multiplication that
        // follows; larger counts are sent to lfd.
        if (_Count > 2305843009213693951UL)
            Module1.lfd();
        // Example: 511 slots make 4088 bytes and take the @new branch, while 512 slots make
        // exactly 4096 bytes and take the lxy branch.
        ulong byteCount = _Count * 8UL;
        void* memory;
        // A zero count yields null without calling either allocator, so callers must accept a null
        // result for empty requests.
        if (byteCount == 0UL)
            memory = null;
        else if (byteCount >= 4096UL)
            memory = Module1.lxy(byteCount);
        else
            memory = (void*) Module1.@new(byteCount);
        // The block is handed back as typed slots without being initialised.
        return (CM.Piket**) memory;
    }

    /// <summary>
    /// The body is empty, so nothing is done for the range from first to last and any pair of
    /// pointers, including null, is accepted.
    /// </summary>
    internal static unsafe void ori(std.sm* self, CM.EdgeInfo* first, CM.EdgeInfo* last)
    {
    }

    /// <summary>
    /// Returns the same constant as MaxSize on std.wt*, and unb reinterprets a std.sm* as that
    /// std.wt*, so both views report one limit.
    /// </summary>
    internal static unsafe ulong MaxSize(std.sm* self) => 658812288346769700;

    /// <summary>
    /// Returns its argument unchanged; no conversion or offset is applied.
    /// </summary>
    internal static unsafe std.wv* orr(std.wv* self) => self;

    internal static unsafe void ors(
      std.fu* self,
      CM.CrossPiketLineBesier3* first,
      CM.CrossPiketLineBesier3* last)
    {
    }

    /// <summary>
    /// Follows the same size routing as the CM.Piket* overload, for CrossPiketLineBesier3 elements
    /// of 56 bytes each; the std.hz argument is ignored.
    /// </summary>
    internal static unsafe CM.CrossPiketLineBesier3* Allocate(std.hz* self, ulong _Count)
    {
        // 329406144173384850 times 56 is 18446744073709551600, just under the ulong maximum, and
        // one more element would overflow, so this is the largest count the multiplication below
        // can hold. MaxSize on std.mq* returns the same number.
        if (_Count > 329406144173384850UL)
            Module1.lfd();
        // Example: 73 elements make 4088 bytes and use @new; 74 elements make 4144 bytes and use
        // lxy.
        ulong byteCount = _Count * 56UL;
        void* memory;
        if (byteCount == 0UL)
            memory = null;
        else if (byteCount >= 4096UL)
            memory = Module1.lxy(byteCount);
        else
            memory = (void*) Module1.@new(byteCount);
        return (CM.CrossPiketLineBesier3*) memory;
    }

    /// <summary>
    /// Same pattern as the CM.Piket* Allocate, for 4-byte ints. 1024 ints make exactly 4096 bytes and already go
    /// through lxy.
    /// </summary>
    internal static unsafe int* Allocate(std.uy* self, ulong _Count)
    {
        // 4611686018427387903 times 4 is 18446744073709551612, the largest multiple of 4 in a
        // ulong, so the product below cannot wrap for accepted counts.
        if (_Count > 4611686018427387903UL)
            Module1.lfd();
        ulong byteCount = _Count * 4UL;
        void* memory;
        if (byteCount == 0UL)
            memory = null;
        else if (byteCount >= 4096UL)
            memory = Module1.lxy(byteCount);
        else
            memory = (void*) Module1.@new(byteCount);
        return (int*) memory;
    }

    internal static unsafe std.wz* osb(std.wz* self) => self;

    /// <summary>
    /// ung and osh both reinterpret the same std.uz address as different struct types. Neither adds
    /// an offset, so both results point at the same bytes.
    /// </summary>
    internal static unsafe std.xd* ung(std.uz* self) => (std.xd*) self;

    internal static unsafe std.xg* osh(std.uz* self) => (std.xg*) self;

    internal static unsafe std.xf* osj(std.xf* self) => self;

    /// <summary>
    /// The body is empty, so the VerticeTriangle range is left as it is.
    /// </summary>
    internal static unsafe void osk(
      std.va* self,
      CM.VerticeTriangle* first,
      CM.VerticeTriangle* last)
    {
    }

    /// <summary>
    /// Returns the same value as MaxSize on std.xh*, the type that uni casts a std.va* to.
    /// </summary>
    internal static unsafe ulong MaxSize(std.va* self) => 184467440737095516;

    internal static unsafe std.xj* osr(std.vb* self) => (std.xj*) self;

    internal static unsafe std.xi* ost(std.xi* self) => self;

    internal static unsafe std.afc* osz(std.acx* self) => (std.afc*) self;

    /// <summary>
    /// Compares the two ints the pointers refer to, not the pointers themselves; self is not read.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool EqualTo(std.afc* self, int* _Left, int* _Right) => *_Left == *_Right;

    /// <summary>
    /// The body is empty, like ori, osk, otg, otl and otq; each of these range methods leaves its
    /// elements untouched.
    /// </summary>
    internal static unsafe void otb(std.gb* self, CM.PiketWall* first, CM.PiketWall* last)
    {
    }

    /// <summary>
    /// MaxSize on std.gb, std.gc, std.gd and std.ge each returns the same value as MaxSize on the
    /// type that the matching uot, uou, unl or unm cast produces (std.ia, std.ib, std.ic, std.ie).
    /// </summary>
    internal static unsafe ulong MaxSize(std.gb* self) => 1152921504606846975;

    internal static unsafe void otg(std.gc* self, CM.PiketInfo* first, CM.PiketInfo* last)
    {
    }

    internal static unsafe ulong MaxSize(std.gc* self) => 192153584101141162;

    internal static unsafe void otl(std.gd* self, CM.Wall* first, CM.Wall* last)
    {
    }

    internal static unsafe ulong MaxSize(std.gd* self) => 1537228672809129301;

    internal static unsafe void otq(std.ge* self, CM.Piket** first, CM.Piket** last)
    {
    }

    /// <summary>
    /// Equals the count limit that the CM.Piket* Allocate checks, so any size within this MaxSize
    /// passes that check.
    /// </summary>
    internal static unsafe ulong MaxSize(std.ge* self) => 2305843009213693951;

    internal static unsafe void otv(std.mp* self) => Module1.own(self);

    /// <summary>
    /// otx, oty, otz and oua each cast self to another struct pointer at the same address before
    /// forwarding, so the callee sees the same memory under its own type.
    /// </summary>
    internal static unsafe void otx(std.afd* self) => Module1.oub((std.ady*) self);

    internal static unsafe void oty(std.afe* self) => Module1.ouc((std.aea*) self);

    internal static unsafe void otz(std.aff* self) => Module1.oud((std.aed*) self);

    internal static unsafe void oua(std.afg* self) => Module1.ouf((std.aej*) self);

    /// <summary>
    /// Treats the first 8 bytes of each std.rm as a stored address and compares those; the memory
    /// they point to is not read.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool AreEqual(std.rm* self, std.rm* _Right) => *(long*) self == *(long*) _Right;

    /// <summary>
    /// Advances the stored address by 8 bytes, one 8-byte slot, and returns self so the call can be
    /// chained. Example: a stored 1000 becomes 1008.
    /// </summary>
    internal static unsafe std.rm* Increment(std.rm* self)
    {
        *(long*) self += 8L;
        return self;
    }

    internal static unsafe ulong MaxSize(std.tk* self) => 576460752303423487;

    /// <summary>
    /// GetAllocator on std.fs and on std.mt both yield std.mq* views of the same address; likewise,
    /// std.fr and std.mu both yield std.mr* views.
    /// </summary>
    internal static unsafe std.mq* GetAllocator(std.fs* self) => (std.mq*) self;

    internal static unsafe ulong MaxSize(std.mq* allocator) => 329406144173384850;

    internal static unsafe std.mr* GetAllocator(std.fr* self) => (std.mr*) self;

    internal static unsafe ulong MaxSize(std.mr* allocator) => 153722867280912930;

    internal static unsafe std.xp* unp(std.tc* self) => (std.xp*) self;

    internal static unsafe ulong MaxSize(std.xp* allocator) => 922337203685477580;

    /// <summary>
    /// ova and ovb pass the key pointer straight on to pid and pie and return their result
    /// unchanged.
    /// </summary>
    internal static unsafe ulong ova(CM.PiketWall** _Keyval) => Module1.pid(_Keyval);

    internal static unsafe ulong ovb(CM.Piket** _Keyval) => Module1.pie(_Keyval);

    internal static unsafe std.aeu* ovc(std.afk* self) => (std.aeu*) self;

    internal static unsafe ulong MaxSize(std.ua* self) => 461168601842738790;

    internal static unsafe std.wn* ovg(std.aag* self) => (std.wn*) self;

    internal static unsafe std.yc* uob(std.uj* self) => (std.yc*) self;

    internal static unsafe ulong MaxSize(std.yc* allocator) => 1537228672809129301;

    /// <summary>
    /// Forwards both pointers to pig unchanged.
    /// </summary>
    internal static unsafe void umh(std.uk* self, wykobi.uh* _Val) => Module1.pig(self, _Val);

    internal static unsafe std.wq* umz(std.sy* self) => (std.wq*) self;

    internal static unsafe ulong MaxSize(std.wq* allocator) => 230584300921369395;

    internal static unsafe std.wt* unb(std.sm* self) => (std.wt*) self;

    internal static unsafe ulong MaxSize(std.wt* allocator) => 658812288346769700;

    internal static unsafe ulong MaxSize(std.ur* self) => 461168601842738790;

    internal static unsafe ulong MaxSize(std.fx* self) => 576460752303423487;

    internal static unsafe std.xg* ovw(std.aai* self) => (std.xg*) self;

    internal static unsafe std.xh* uni(std.va* self) => (std.xh*) self;

    internal static unsafe ulong MaxSize(std.xh* allocator) => 184467440737095516;

    internal static unsafe std.xj* ovz(std.aaj* self) => (std.xj*) self;

    /// <summary>
    /// Reads the first 4 bytes of std.sg as a float; uor returns the address of that same float.
    /// </summary>
    internal static unsafe float owc(std.sg* self) => *(float*) self;

    internal static unsafe ulong MaxSize(std.ve* self) => 65881228834676970;

    internal static unsafe std.ia* uot(std.gb* self) => (std.ia*) self;

    internal static unsafe ulong MaxSize(std.ia* allocator) => 1152921504606846975;

    internal static unsafe std.ib* uou(std.gc* self) => (std.ib*) self;

    internal static unsafe ulong MaxSize(std.ib* allocator) => 192153584101141162;

    internal static unsafe std.ic* unl(std.gd* self) => (std.ic*) self;

    internal static unsafe ulong MaxSize(std.ic* allocator) => 1537228672809129301;

    internal static unsafe std.ie* unm(std.ge* self) => (std.ie*) self;

    internal static unsafe ulong MaxSize(std.ie* allocator) => 2305843009213693951;

    /// <summary>
    /// Acts on the pointer that owq stored in the guard's first 8 bytes: a stored zero means there
    /// is nothing to do, and any other value is handed to oxs. owq must therefore run first;
    /// otherwise whatever the guard already holds is used.
    /// </summary>
    internal static unsafe void owp(std.sg._Clear_guard* self)
    {
        ulong target = (ulong) *(long*) self;
        if (target == 0UL)
            return;
        Module1.oxs(target);
    }

    /// <summary>
    /// Records the target as a 64-bit address in the guard and returns the guard, which owp later
    /// reads.
    /// </summary>
    internal static unsafe std.sg._Clear_guard* owq(std.sg._Clear_guard* self, std.sg* _Target_)
    {
        *(long*) self = (long) _Target_;
        return self;
    }

    /// <summary>
    /// The body is empty, so neither iterator is changed.
    /// </summary>
    internal static unsafe void owr(std.rm* self, std.rm* _Right)
    {
    }

    /// <summary>
    /// Loads the stored node address from self and adds 16 bytes to reach the std.ut value.
    /// Example: a stored address of 1000 yields 1016. oyz reinterprets such a std.ut* as an int*.
    /// </summary>
    internal static unsafe std.ut* Dereference(std.rl* self) => (std.ut*) (*(long*) self + 16L);

    internal static unsafe std.wb* ump(std.tk* self) => (std.wb*) self;

    internal static unsafe ulong MaxSize(std.wb* allocator) => 576460752303423487;

    internal static unsafe std.mq* GetAllocator(std.mt* self) => (std.mq*) self;

    internal static unsafe std.mr* GetAllocator(std.mu* self) => (std.mr*) self;

    internal static unsafe std.xp* uoy(std.zd* self) => (std.xp*) self;

    internal static unsafe std.aeu* upu(std.ua* self) => (std.aeu*) self;

    internal static unsafe ulong MaxSize(std.aeu* allocator) => 461168601842738790;

    internal static unsafe std.yc* upe(std.zh* self) => (std.yc*) self;

    internal static unsafe std.wq* uod(std.ye* self) => (std.wq*) self;

    internal static unsafe std.wt* uog(std.yh* self) => (std.wt*) self;

    internal static unsafe std.wv* und(std.ur* self) => (std.wv*) self;

    internal static unsafe ulong MaxSize(std.wv* allocator) => 461168601842738790;

    /// <summary>
    /// NotEquals is the exact negation of AreEqual below; both work on the first 8 bytes of each
    /// std.uu.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool NotEquals(std.uu* self, std.uu* _Right) => *(long*) self != *(long*) _Right;

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool AreEqual(std.uu* self, std.uu* _Right) => *(long*) self == *(long*) _Right;

    /// <summary>
    /// Same 16-byte offset as the std.rl Dereference. NotEquals and AreEqual above compare only the stored pointers, never the
    /// values.
    /// </summary>
    internal static unsafe std.ut* Dereference(std.uu* self) => (std.ut*) (*(long*) self + 16L);

    internal static unsafe std.wz* unf(std.fx* self) => (std.wz*) self;

    internal static unsafe ulong MaxSize(std.wz* allocator) => 576460752303423487;

    internal static unsafe std.xh* uoo(std.yr* self) => (std.xh*) self;

    internal static unsafe ulong MaxSize(std.vd* self) => 2305843009213693951;

    /// <summary>
    /// Returns self as a float*, pointing at the same float that owc reads.
    /// </summary>
    internal static unsafe float* uor(std.sg* self) => (float*) self;

    internal static unsafe std.yv* uos(std.ve* self) => (std.yv*) self;

    internal static unsafe ulong MaxSize(std.yv* allocator) => 65881228834676970;

    internal static unsafe std.ia* upk(std.io* self) => (std.ia*) self;

    internal static unsafe std.ib* upl(std.ip* self) => (std.ib*) self;

    internal static unsafe std.ic* uov(std.iq* self) => (std.ic*) self;

    internal static unsafe std.ie* uow(std.ir* self) => (std.ie*) self;

    /// <summary>
    /// oxp and oxu give std.ms* views of a std.mp and a std.mv without moving the address.
    /// </summary>
    internal static unsafe std.ms* oxp(std.mp* self) => (std.ms*) self;

    internal static unsafe std.wb* unn(std.xn* self) => (std.wb*) self;

    internal static unsafe std.aeu* upv(std.afk* self) => (std.aeu*) self;

    internal static unsafe std.wv* uoi(std.yj* self) => (std.wv*) self;

    internal static unsafe std.wz* uom(std.yp* self) => (std.wz*) self;

    internal static unsafe std.yu* uoq(std.yt* self) => (std.yu*) self;

    internal static unsafe ulong MaxSize(std.yu* allocator) => 2305843009213693951;

    internal static unsafe std.yv* upi(std.zl* self) => (std.yv*) self;

    internal static unsafe std.ms* oxu(std.mv* self) => (std.ms*) self;

    internal static unsafe void oya(std.xm* self)
    {
    }

    /// <summary>
    /// oyb through oyh return self and never read other, so these conversions copy no state from
    /// the source.
    /// </summary>
    internal static unsafe std.xu* oyb(std.xu* self, std.wj* other) => self;

    internal static unsafe std.xy* oyc(std.xy* self, std.wl* other) => self;

    internal static unsafe std.ym* oyd(std.ym* self, std.uy* other) => self;

    internal static unsafe std.ll* oye(std.ll* self, std.xa* other) => self;

    internal static unsafe std.lo* oyf(std.lo* self, std.xb* other) => self;

    internal static unsafe std.lr* oyg(std.lr* self, std.xc* other) => self;

    internal static unsafe std.yu* oyh(std.yu* self, std.xk* other) => self;

    internal static unsafe std.wc* oyi(std.wc* _Arg) => _Arg;

    internal static unsafe std.aal* oym(std.aal* _Arg) => _Arg;

    internal static unsafe bool* oyn(bool* _Arg) => _Arg;

    /// <summary>
    /// Reads the count through the pointer as a long and reinterprets it as ulong before
    /// forwarding, leaving the caller's count unmodified; the result comes from the Allocate
    /// overload for std.ic.
    /// </summary>
    internal static unsafe CM.Wall* oyo(std.ic* _Al, ulong* _Count) => Module1.Allocate(_Al, (ulong) *(long*) _Count);

    internal static unsafe CM.Wall** oyp(CM.Wall** _Arg) => _Arg;

    /// <summary>
    /// oyr and oyt are identical: each returns the Wall pointer stored in the iterator slot.
    /// </summary>
    internal static unsafe CM.Wall* oyr(CM.Wall** _It) => *_It;

    internal static unsafe CM.Wall* oyt(CM.Wall** _It) => *_It;

    internal static unsafe int* oyz(std.ut* _Val) => (int*) _Val;

    /// <summary>
    /// Returns true for every argument, including null, without reading the pointer; ozp and ozr
    /// below do the same.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool oza(CM.Piket** _Val) => true;

    /// <summary>
    /// The sought pointer is passed as its integer address, so the search matches slots that hold
    /// exactly that address, not Piket objects with equal contents.
    /// </summary>
    internal static unsafe CM.Piket** ozb(CM.Piket** _First, CM.Piket** _Last, CM.Piket* _Val) => (CM.Piket**) Module1.__std_find_trivial_8((void*) _First, (void*) _Last, (ulong) _Val);

    internal static unsafe std.up* ozc(std.up* _Arg) => _Arg;

    /// <summary>
    /// Every finite float compares less than the value returned.
    /// </summary>
    internal static float ozg() => float.PositiveInfinity;

    /// <summary>
    /// Returns true when the difference lies strictly outside the range from minus epsilon to plus
    /// epsilon; a difference equal to either bound counts as not differing. Example: 1.0 and 0.5
    /// with epsilon 0.25 give 0.5, which exceeds 0.25, so the result is true; with epsilon 0.5 the
    /// result is false.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool DiffersByMoreThan(float* val1, float* val2, float* epsilon)
    {
        float difference = *val1 - *val2;
        float tolerance = *epsilon;
        int result;
        // Both comparisons are false for a NaN difference, so NaN reports as not differing. A
        // negative epsilon makes at least one comparison true for any non-NaN difference, so such
        // an epsilon reports every pair as differing.
        if (!(-(double) tolerance > (double) difference) && !((double) difference > (double) tolerance))
        {
            result = 0;
        }
        else
        {
            result = 1;
        }
        // The result is carried as an int narrowed to a byte, and only a nonzero byte becomes
        // true.
        return (byte) result != 0;
    }

    /// <summary>
    /// Finds the point of segment (x1,y1)-(x2,y2) closest to (px,py) and writes it to nx and ny;
    /// nothing is returned. It projects the point onto the segment direction and clamps the result
    /// to the two endpoints.
    /// </summary>
    internal static unsafe void NearestPointOnSegment(
      float* x1,
      float* y1,
      float* x2,
      float* y2,
      float* px,
      float* py,
      float* nx,
      float* ny)
    {
        float dx = *x2 - *x1;
        float dy = *y2 - *y1;
        // projection is the dot product of P minus A with B minus A, computed in double and
        // rounded to float. Example: A (0,0), B (4,0) and P (1,3) give 4.
        float projection = (float) ((double) (*px - *x1) * (double) dx + (double) (*py - *y1) * (double) dy);
        // A projection at or below zero means P lies at or behind A, so A is the answer. A
        // zero-length segment also gives zero here, which keeps the division below from dividing
        // by zero.
        if ((double) projection <= 0.0)
        {
            *nx = *x1;
            *ny = *y1;
        }
        else
        {
            // Continuing the example, lengthSquared is 16. P (5,1) would give a projection of 20,
            // which reaches 16, so B would be returned.
            double lengthSquared = (double) dx * (double) dx + (double) dy * (double) dy;
            // lengthSquared is rounded to float before both the comparison and the division, so
            // both use the same value.
            if ((double) (float) lengthSquared <= (double) projection)
            {
                *nx = *x2;
                *ny = *y2;
            }
            else
            {
                // t falls between 0 and 1 here. Example: 4 / 16 gives t = 0.25, so the result is
                // (1, 0).
                float t = (float) ((double) projection / (double) (float) lengthSquared);
                *nx = (float) ((double) t * (double) dx + (double) *x1);
                *ny = (float) ((double) t * (double) dy + (double) *y1);
            }
        }
    }

    /// <summary>
    /// Returns the Euclidean distance between the two points. Example: (0,0) and (3,4) give dx -3
    /// and dy -4, a sum of squares of 25, and a result of 5.
    /// </summary>
    internal static unsafe float PointDistance(float* x1, float* y1, float* x2, float* y2)
    {
        float dx = *x1 - *x2;
        float dy = *y1 - *y2;
        // The squares are summed in double and rounded to float once, then passed to sqrtf.
        float y = (float) ((double) dx * (double) dx + (double) dy * (double) dy);
        return Module1.sqrtf(y);
    }

    internal static unsafe CM.PiketWall** ozi(CM.PiketWall** _Arg) => _Arg;

    internal static unsafe std.st* ozo(std.st* _Arg) => _Arg;

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool ozp(CM.Piket** _Val) => true;

    internal static unsafe CM.Piket** ozq(CM.Piket** _First, CM.Piket** _Last, CM.Piket* _Val) => (CM.Piket**) Module1.__std_find_trivial_8((void*) _First, (void*) _Last, (ulong) _Val);

    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool ozr(CM.Piket** _Val) => true;

    internal static unsafe CM.Piket** ozs(CM.Piket** _First, CM.Piket** _Last, CM.Piket* _Val) => (CM.Piket**) Module1.__std_find_trivial_8((void*) _First, (void*) _Last, (ulong) _Val);

    internal static unsafe CM.Piket*** ozt(CM.Piket*** _Arg) => _Arg;

    /// <summary>
    /// Follows the same pattern as oyo: the count is read through the pointer and forwarded to the
    /// Allocate overload for std.wq.
    /// </summary>
    internal static unsafe CM.WallTriangle* ozu(std.wq* _Al, ulong* _Count) => Module1.Allocate(_Al, (ulong) *(long*) _Count);

    internal static unsafe CM.WallTriangle** ozv(CM.WallTriangle** _Arg) => _Arg;

    internal static unsafe CM.WallTriangle* ozx(CM.WallTriangle** _It) => *_It;

    internal static unsafe CM.WallTriangle* ozz(CM.WallTriangle** _It) => *_It;

    /// <summary>
    /// paa forwards to pmb and pab forwards to plz, passing the source range and destination
    /// unchanged and returning what the callee returns.
    /// </summary>
    internal static unsafe CM.WallTriangle* paa(
      CM.WallTriangle* _First,
      CM.WallTriangle* _Last,
      CM.WallTriangle* _Dest)
    {
        return Module1.pmb(_First, _Last, _Dest);
    }

    internal static unsafe CM.WallTriangle* pab(
      CM.WallTriangle* _First,
      CM.WallTriangle* _Last,
      CM.WallTriangle* _Dest)
    {
        return Module1.plz(_First, _Last, _Dest);
    }

    /// <summary>
    /// Returns true when the values differ by at most 1e-10 either way. Unlike DiffersByMoreThan, true here means
    /// close. The tolerance is fixed and absolute. Around 1.0, neighbouring floats are about 1.2e-7
    /// apart, so there only exactly equal values pass. The test is looser only very near zero.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static unsafe bool pac(float* val1, float* val2)
    {
        float difference = *val1 - *val2;
        int result;
        // Both bounds are the float 1e-10, with the lower one widened to double, so the accepted
        // range is symmetric. A NaN difference fails both tests and gives false.
        if (-1.0000000133514319E-10 <= (double) difference && difference <= 1E-10f)
        {
            result = 1;
        }
        else
        {
            result = 0;
        }
        return (byte) result != 0;
    }

    internal static unsafe std.aam* pag(std.aam* _Arg) => _Arg;

    internal static unsafe std.aan* pam(std.aan* _Arg) => _Arg;

    /// <summary>
    /// The body is empty, so the std.ro range is not touched; par, pas, pem, pen and peb below are
    /// empty in the same way.
    /// </summary>
    internal static unsafe void pan(std.ro* _First, std.ro* _Last)
    {
    }

    internal static unsafe std.ro* pao(std.ro* _Arg) => _Arg;

    internal static unsafe std.ro* paq(std.ro* _It) => _It;

    internal static unsafe void par(std.wb* allocator, int* _Ptr)
    {
    }

    internal static unsafe void pas(std.vz** _Obj)
    {
    }

    internal static unsafe std.vg** pat(std.vg** _Arg) => _Arg;

    /// <summary>
    /// Stores the address of _This_arg in the first 8 bytes of self and returns self; pce, pci,
    /// peo, pet and pfh do the same for their own pointer types.
    /// </summary>
    internal static unsafe std.adf* pau(std.adf* self, int* _This_arg)
    {
        *(long*) self = (long) _This_arg;
        return self;
    }

    internal static unsafe std.adf* pav(std.adf* _Arg) => _Arg;

    /// <summary>
    /// Copies only the 8-byte pointer value from source into _Obj, not the object it points to;
    /// pcp, pdm, pew, pfk and pfy work the same way.
    /// </summary>
    internal static unsafe void pax(std.vg** _Obj, std.vg** source) => *(long*) _Obj = *(long*) source;

    internal static unsafe std.vg** pay(std.vg** _Arg) => _Arg;

    /// <summary>
    /// Reads the old pointer before overwriting it and returns it to the caller. The std.vk, std.zz and std.vr
    /// Exchange follow the same order.
    /// </summary>
    internal static unsafe std.vg* Exchange(std.vg** _Val, std.vg** _New_val)
    {
        long previous = *(long*) _Val;
        *(long*) _Val = *(long*) _New_val;
        return (std.vg*) previous;
    }

    /// <summary>
    /// Frees the std.vg block, giving delete a fixed 40 bytes; pea uses the same size for std.zz,
    /// and pfn uses 64 bytes for std.vr.
    /// </summary>
    internal static unsafe void pba(std.wd* _Al, std.vg* _Ptr)
    {
        Module1.delete((void*) _Ptr, 40UL);
    }

    /// <summary>
    /// pbc, pbi and pbo read the count through the pointer and forward it to the Allocate overload
    /// for their allocator type.
    /// </summary>
    internal static unsafe CM.OutputLine* pbc(std.mq* _Al, ulong* _Count) => Module1.Allocate(_Al, (ulong) *(long*) _Count);

    /// <summary>
    /// Each Unfancy overload returns its pointer unchanged.
    /// </summary>
    internal static unsafe CM.OutputLine* Unfancy(CM.OutputLine* _Ptr) => _Ptr;

    internal static unsafe CM.OutputLine* pbg(CM.OutputLine** _It) => *_It;

    internal static unsafe CM.OutputPoly* pbi(std.mr* _Al, ulong* _Count) => Module1.Allocate(_Al, (ulong) *(long*) _Count);

    internal static unsafe CM.OutputPoly* Unfancy(CM.OutputPoly* _Ptr) => _Ptr;

    internal static unsafe CM.OutputPoly* pbm(CM.OutputPoly** _It) => *_It;

    internal static unsafe std.tn* pbo(std.xp* _Al, ulong* _Count) => Module1.Allocate(_Al, (ulong) *(long*) _Count);

    internal static unsafe std.tn* Unfancy(std.tn* _Ptr) => _Ptr;

    internal static unsafe std.tn* pbs(std.tn** _It) => *_It;

    internal static unsafe int** pbt(int** _Arg) => _Arg;

    internal static unsafe std.ts* Unfancy(std.ts* _Ptr) => _Ptr;

    internal static unsafe std.ts* pca(std.ts** _It) => *_It;

    internal static unsafe std.ts** pcb(std.ts** _Arg) => _Arg;

    internal static unsafe std.adh* pce(std.adh* self, CM.PiketWall** _This_arg)
    {
        *(long*) self = (long) _This_arg;
        return self;
    }

    internal static unsafe std.adh* pcf(std.adh* _Arg) => _Arg;

    internal static unsafe std.yx** pch(std.yx** _Arg) => _Arg;

    internal static unsafe std.adj* pci(std.adj* self, CM.Piket** _This_arg)
    {
        *(long*) self = (long) _This_arg;
        return self;
    }

    internal static unsafe std.adj* pcj(std.adj* _Arg) => _Arg;

    internal static unsafe std.yz** pcl(std.yz** _Arg) => _Arg;

    internal static unsafe CM.PiketWall** pcm(std.tx* _Val) => (CM.PiketWall**) _Val;

    internal static unsafe std.vk** pcn(std.vk** _Arg) => _Arg;

    internal static unsafe void pcp(std.vk** _Obj, std.vk** source) => *(long*) _Obj = *(long*) source;

    internal static unsafe std.vk** pcq(std.vk** _Arg) => _Arg;

    internal static unsafe std.vk* Exchange(std.vk** _Val, std.vk** _New_val)
    {
        long previous = *(long*) _Val;
        *(long*) _Val = *(long*) _New_val;
        return (std.vk*) previous;
    }

    internal static unsafe float* Unfancy(float* _Ptr) => _Ptr;

    internal static unsafe float* pcv(float** _Val) => *_Val;

    /// <summary>
    /// Allocates Ogre.Vector3 elements through the std.yc overload, whose MaxSize is shown above.
    /// </summary>
    internal static unsafe Ogre.Vector3* pcy(std.yc* _Al, ulong* _Count) => Module1.Allocate(_Al, (ulong) *(long*) _Count);

    internal static unsafe Ogre.Vector3* Unfancy(Ogre.Vector3* _Ptr) => _Ptr;

    internal static unsafe Ogre.Vector3* pdc(Ogre.Vector3** _It) => *_It;

    internal static unsafe wykobi.uh* pdg(wykobi.uh** _It) => *_It;

    internal static unsafe wykobi.uh** pdh(wykobi.uh** _Arg) => _Arg;

    internal static unsafe CM.WallTriangle* pdk(CM.WallTriangle* _Ptr) => _Ptr;

    internal static unsafe void pdm(CM.Piket** _Obj, CM.Piket** source) => *(long*) _Obj = *(long*) source;

    /// <summary>
    /// The allocator is not used; only the pointer value in source is written to _Ptr. pdy and pgb
    /// do the same.
    /// </summary>
    internal static unsafe void pdn(std.up* allocator, CM.Piket** _Ptr, CM.Piket** source) => *(long*) _Ptr = *(long*) source;

    internal static unsafe CM.Piket** pdp(CM.Piket*** _It) => *_It;

    internal static unsafe CM.EdgeInfo* pdt(std.wt* _Al, ulong* _Count) => Module1.Allocate(_Al, (ulong) *(long*) _Count);

    internal static unsafe CM.EdgeInfo* Unfancy(CM.EdgeInfo* _Ptr) => _Ptr;

    internal static unsafe CM.EdgeInfo* pdx(CM.EdgeInfo** _It) => *_It;

    internal static unsafe void pdy(std.yi* allocator, CM.Piket** _Ptr, CM.Piket** source) => *(long*) _Ptr = *(long*) source;

    internal static unsafe std.zz* Exchange(std.zz** _Val, std.zz** _New_val)
    {
        long previous = *(long*) _Val;
        *(long*) _Val = *(long*) _New_val;
        return (std.zz*) previous;
    }

    internal static unsafe void pea(std.wv* _Al, std.zz* _Ptr)
    {
        Module1.delete((void*) _Ptr, 40UL);
    }

    internal static unsafe void peb(std.zz** _Obj)
    {
    }

    internal static unsafe CM.CrossPiketLineBesier3* pec(CM.CrossPiketLineBesier3* _Arg) => _Arg;

    internal static unsafe CM.CrossPiketLineBesier3* Unfancy(CM.CrossPiketLineBesier3* _Ptr) => _Ptr;

    internal static unsafe CM.CrossPiketLineBesier3* pef(CM.CrossPiketLineBesier3** _Val) => *_Val;

    internal static unsafe std.rh* pej(std.rh* _Arg) => _Arg;

    /// <summary>
    /// Copies one int from source into _Ptr; the allocator is ignored.
    /// </summary>
    internal static unsafe void pek(std.yn* allocator, int* _Ptr, int* source) => *_Ptr = *source;

    internal static unsafe CM.OutputType* pel(CM.OutputType* _Val) => _Val;

    internal static unsafe void pem(std.wz* allocator, CM.OutputType* _Ptr)
    {
    }

    internal static unsafe void pen(std.ja** _Obj)
    {
    }

    internal static unsafe std.adl* peo(std.adl* self, CM.OutputType* _This_arg)
    {
        *(long*) self = (long) _This_arg;
        return self;
    }

    internal static unsafe std.adl* pep(std.adl* _Arg) => _Arg;

    /// <summary>
    /// Reinterprets the std.adq address as a CM.Vertice without any offset; pfe does the same from
    /// std.tq to std.nj.
    /// </summary>
    internal static unsafe CM.Vertice* per(std.adq* _Val) => (CM.Vertice*) _Val;

    internal static unsafe std.xe** pes(std.xe** _Arg) => _Arg;

    internal static unsafe std.adn* pet(std.adn* self, CM.Vertice* _This_arg)
    {
        *(long*) self = (long) _This_arg;
        return self;
    }

    internal static unsafe std.adn* peu(std.adn* _Arg) => _Arg;

    internal static unsafe void pew(std.xe** _Obj, std.xe** source) => *(long*) _Obj = *(long*) source;

    internal static unsafe std.xe** pex(std.xe** _Arg) => _Arg;

    internal static unsafe CM.VerticeTriangle* pez(std.xh* _Al, ulong* _Count) => Module1.Allocate(_Al, (ulong) *(long*) _Count);

    internal static unsafe CM.VerticeTriangle* Unfancy(CM.VerticeTriangle* _Ptr) => _Ptr;

    internal static unsafe CM.VerticeTriangle* pfd(CM.VerticeTriangle** _It) => *_It;

    internal static unsafe std.nj* pfe(std.tq* _Val) => (std.nj*) _Val;

    internal static unsafe std.vr** pfg(std.vr** _Arg) => _Arg;

    internal static unsafe std.adp* pfh(std.adp* self, std.nj* _This_arg)
    {
        *(long*) self = (long) _This_arg;
        return self;
    }

    internal static unsafe std.adp* pfi(std.adp* _Arg) => _Arg;

    internal static unsafe void pfk(std.vr** _Obj, std.vr** source) => *(long*) _Obj = *(long*) source;

    internal static unsafe std.vr** pfl(std.vr** _Arg) => _Arg;

    internal static unsafe std.vr* Exchange(std.vr** _Val, std.vr** _New_val)
    {
        long previous = *(long*) _Val;
        *(long*) _Val = *(long*) _New_val;
        return (std.vr*) previous;
    }

    internal static unsafe void pfn(std.xi* _Al, std.vr* _Ptr)
    {
        Module1.delete((void*) _Ptr, 64UL);
    }

    /// <summary>
    /// pfp, pfv and pfz read the count through the pointer and forward it to the Allocate overload
    /// for std.ia, std.ib or std.ie.
    /// </summary>
    internal static unsafe CM.PiketWall* pfp(std.ia* _Al, ulong* _Count) => Module1.Allocate(_Al, (ulong) *(long*) _Count);

    internal static unsafe CM.PiketWall* pfq(CM.PiketWall* _Ptr) => _Ptr;

    internal static unsafe CM.PiketWall* pft(CM.PiketWall** _It) => *_It;

    /// <summary>
    /// Passes the destination first and the source second to lgw; the allocator is not forwarded.
    /// </summary>
    internal static unsafe void pfu(std.ib* allocator, CM.PiketInfo* _Ptr, CM.PiketInfo* source) => Module1.lgw(_Ptr, source);

    internal static unsafe CM.PiketInfo* pfv(std.ib* _Al, ulong* _Count) => Module1.Allocate(_Al, (ulong) *(long*) _Count);

    /// <summary>
    /// Returns the element pointer held in the iterator slot.
    /// </summary>
    internal static unsafe CM.PiketInfo* Dereference(CM.PiketInfo** _It) => *_It;

    internal static unsafe void pfy(CM.Piket** _Obj, CM.Piket** source) => *(long*) _Obj = *(long*) source;

    internal static unsafe CM.Piket** pfz(std.ie* _Al, ulong* _Count) => Module1.Allocate(_Al, (ulong) *(long*) _Count);

    internal static unsafe CM.Piket** pga(CM.Piket** _Ptr) => _Ptr;

    internal static unsafe void pgb(std.ie* allocator, CM.Piket** _Ptr, CM.Piket** source) => *(long*) _Ptr = *(long*) source;

    internal static unsafe CM.Piket** pgd(CM.Piket*** _It) => *_It;

    /// <summary>
    /// From here to the end, each method returns its argument unchanged and none reads through the
    /// pointer.
    /// </summary>
    internal static unsafe std.vz** pgf(std.vz** _Val) => _Val;

    internal static unsafe std.vz** pgg(std.vz** _Arg) => _Arg;

    internal static unsafe std.vg** pgh(std.vg** _Val) => _Val;

    internal static unsafe std.ri* pgi(std.ri* _Arg) => _Arg;

    internal static unsafe std.rj* pgk(std.rj* _Arg) => _Arg;

    internal static unsafe std.vk** pgm(std.vk** _Val) => _Val;

    internal static unsafe std.zz** pgn(std.zz** _Val) => _Val;

    internal static unsafe std.zz** pgo(std.zz** _Arg) => _Arg;

    internal static unsafe std.rk* pgp(std.rk* _Arg) => _Arg;

    internal static unsafe std.ja** pgr(std.ja** _Val) => _Val;

    internal static unsafe std.ja** pgs(std.ja** _Arg) => _Arg;

    internal static unsafe std.xe** pgt(std.xe** _Val) => _Val;

    internal static unsafe std.vr** pgu(std.vr** _Val) => _Val;

    internal static unsafe std.rl* pgv(std.rl* _Arg) => _Arg;
}
