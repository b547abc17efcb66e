/*
 * Gathers small pointer helpers that Module1 uses with wall, piket, triangle and output data. Most
 * methods return their argument unchanged, copy or swap a pointer, index an array with a fixed
 * stride, or store and read back the pointer held at the start of a tuple or iterator. The
 * Allocate overloads and the GetSizeOfN helpers share one sizing rule. Each calls lfd for any
 * count whose byte size would not fit in ulong, and otherwise multiplies the count by its element
 * size. An Allocate returns null for a zero count, sends blocks of 4096 bytes or more to lxy and
 * smaller blocks to @new, and pps and psw hand single 40-byte std.vi elements to delete. A few
 * float helpers compare values within a tolerance, ease values between 0 and 1, and compare Radian
 * values, while GetDebugInstance keeps one lazily created CM.Debug in gae.
 */
using System;
using System.Runtime.InteropServices;

using static System.Math;

#pragma warning disable 162, 219

internal partial class Module1
{
	/// <summary>
	/// Returns its argument unchanged, null included. This and the other one-line pass-throughs in
	/// the file do no work beyond handing back the same pointer, so their result always equals
	/// their input.
	/// </summary>
	internal static unsafe std.vp** pgx(std.vp** _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.vn** pgy(std.vn** _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.yx** pha(std.yx** _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.yz** phb(std.yz** _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.ia* phc(std.ia* _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.PiketWall** phd(CM.PiketWall** _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.ib* phe(std.ib* _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.PiketInfo** phf(CM.PiketInfo** _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.ic* phg(std.ic* _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.Wall** phh(CM.Wall** _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.ih* phi(std.ih* _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.PiketCache.Walls2dCache** phj(CM.PiketCache.Walls2dCache** _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.vz** phk(std.vz** _Arg)
	{
		return _Arg;
	}
	internal static unsafe ulong* phl(ulong* _Arg)
	{
		return _Arg;
	}
	/// <summary>
	/// Reads the old pointer before writing, then stores the pointer taken from _New_val into *_Val
	/// and returns the old one. For example, if *_Val is A and *_New_val is B, the slot ends as B
	/// and A is returned. If both arguments name the same slot, its value is kept and also
	/// returned.
	/// </summary>
	internal static unsafe std.vz* Exchange(std.vz** _Val, void** _New_val)
	{
		var _Old_val = *_Val;
		*_Val = (std.vz*)*_New_val;
		return _Old_val;
	}
	internal static unsafe std.ja* Exchange(std.ja** _Val, void** _New_val)
	{
		var _Old_val = *_Val;
		*_Val = (std.ja*)*_New_val;
		return _Old_val;
	}
	internal static unsafe void pho(std.vi** _Obj)
	{
	}
	internal static unsafe CM.PiketWall** php(CM.PiketWall** _Val)
	{
		return _Val;
	}
	internal static unsafe void Destroy(std.aeu* __unnamed000, CM.PiketWall** _Ptr)
	{
	}
	internal static unsafe std.vi* Exchange(std.vi** _Val, void** _New_val)
	{
		var _Old_val = *_Val;
		*_Val = (std.vi*)*_New_val;
		return _Old_val;
	}
	internal static unsafe std.xl* Exchange(std.xl** _Val, void** _New_val)
	{
		var _Old_val = *_Val;
		*_Val = (std.xl*)*_New_val;
		return _Old_val;
	}
	internal static unsafe void Destroy(std.wv* __unnamed000, CM.Piket** _Ptr)
	{
	}
	internal static unsafe std.zz* Exchange(std.zz** _Val, void** _New_val)
	{
		var _Old_val = *_Val;
		*_Val = (std.zz*)*_New_val;
		return _Old_val;
	}
	internal static unsafe CM.Piket** phv(CM.Piket** _Ptr)
	{
		return _Ptr;
	}
	internal static unsafe CM.PiketWall* phx(CM.PiketWall* _Ptr)
	{
		return _Ptr;
	}
	internal static unsafe std.vl* phy(std.vl* _Val)
	{
		return _Val;
	}
	/// <summary>
	/// Calls lfd when _Count is above 4611686018427387903, the largest count whose product by 4
	/// fits in ulong: 4611686018427387903 * 4 = 18446744073709551612. Below that bound the multiply
	/// is exact, so a count of 10 gives 40.
	/// </summary>
	internal static ulong GetSizeOfN4(ulong _Count)
	{
		if (_Count > 4611686018427387903UL)
			lfd();

		return _Count * 4U;
	}
	internal static unsafe CM.Piket** pia(CM.Piket** _Ptr)
	{
		return _Ptr;
	}
	internal static unsafe std.xd* pib(std.xd* _Val)
	{
		return _Val;
	}
	/// <summary>
	/// Copies the pointer value from _Src into _Obj. The object it points to is not copied.
	/// </summary>
	internal static unsafe void Construct(std.xl** _Obj, std.xl** _Src)
	{
		*_Obj = *_Src;
    }
	internal static unsafe void DestroyRange(CM.WallProj* _First, CM.WallProj* _Last, std.ms* _Al)
    {
	}
	internal static unsafe void piq(std.aga* _This)
	{
	}
	internal static unsafe void piw(std.agb* _This)
	{
	}
	internal static unsafe void piz(std.agc* _This)
	{
	}
	internal static unsafe void pjc(std.agd* _This)
	{
	}
	internal static unsafe void pjf(std.age* _This)
	{
	}
	internal static unsafe void pji(std.agf* _This)
	{
	}
	internal static unsafe void pjl(std.agg* _This)
	{
	}
	internal static unsafe void pjo(std.agh* _This)
	{
	}
	internal static unsafe void pjr(std.agi* _This)
	{
	}
	internal static unsafe void pju(std.agj* _This)
	{
	}
	/// <summary>
	/// Reads the 8-byte address at the start of each operand and shifts their difference right by
	/// 3, giving a count of 8-byte slots. For example, 0x1040 minus 0x1000 is 64 bytes, and 64
	/// &gt;&gt; 3 is 8. When _Right holds the larger address, the result is negative.
	/// </summary>
	internal static unsafe long pkc(std.rm* _This, std.rm* _Right)
	{
		return ((*((long*)_This)) - (*((long*)_Right))) >> 3;
	}
	/// <summary>
	/// Takes the address stored in the first 8 bytes of _This and returns it moved 16 bytes
	/// forward, typed as int*. Nothing is read at that address here.
	/// </summary>
	internal static unsafe int* pkd(std.ro* _This)
	{
		return (int*)(*((long*)_This) + 16L);
	}
	internal static unsafe std.wa* umo(std.tk* _This)
	{
		return ((std.wa*)_This);
	}
	internal static unsafe std.wc* upr(std.tk* _This)
	{
		return ((std.wc*)_This);
	}
	internal static unsafe int* pke(int* _Val)
	{
		return _Val;
	}
	/// <summary>
	/// Allocates raw room for _Count 56-byte CM.OutputLine elements and runs no constructor. The
	/// bound 329406144173384850 is the largest count for which 329406144173384850 * 56 =
	/// 18446744073709551600 stays inside ulong, so lfd is called before the multiply could wrap.
	/// </summary>
	internal static unsafe CM.OutputLine* Allocate(std.mq* _This, ulong _Count)
	{
		if (_Count > 329406144173384850UL)
			lfd();

		var _Block_size = _Count * 56U;
		// A zero count returns null and calls neither allocator. Blocks of at least 4096 bytes go
		// to lxy and smaller blocks go to @new. For example, 73 elements need 4088 bytes and use
		// @new, while 74 elements need 4144 bytes and use lxy.
		return ((CM.OutputLine*)(((_Block_size == 0U) ? null : (_Block_size >= 4096U ? lxy(_Block_size) : @new(_Block_size)))));
	}
	/// <summary>
	/// Same pattern as the CM.OutputLine Allocate for 120-byte elements. 153722867280912930 * 120 = 18446744073709551600,
	/// which is still within ulong.
	/// </summary>
	internal static unsafe CM.OutputPoly* Allocate(std.mr* _This, ulong _Count)
	{
		// The size split here works out as follows: 34 elements are 4080 bytes and go to @new,
		// while 35 elements are 4200 bytes and go to lxy.
		if (_Count > 153722867280912930UL)
			lfd();

		var _Block_size = _Count * 120U;
		return ((CM.OutputPoly*)(((_Block_size == 0U) ? null : (_Block_size >= 4096U ? lxy(_Block_size) : @new(_Block_size)))));
	}
	/// <summary>
	/// Same pattern as the CM.OutputLine Allocate for 20-byte elements. The limit times 20 is 18446744073709551600.
	/// </summary>
	internal static unsafe std.tn* Allocate(std.xp* _This, ulong _Count)
	{
		// With 20-byte elements, 204 elements give 4080 bytes through @new and 205 give 4100 bytes
		// through lxy.
		if (_Count > 922337203685477580UL)
			lfd();

		var _Block_size = _Count * 20U;
		return ((std.tn*)(((_Block_size == 0U) ? null : (_Block_size >= 4096U ? lxy(_Block_size) : @new(_Block_size)))));
	}
	internal static unsafe std.vj* umv(std.ua* _This)
	{
		return ((std.vj*)_This);
	}
	internal static unsafe std.wn* pki(std.ua* _This)
	{
		return ((std.wn*)_This);
	}
	internal static unsafe CM.PiketWall** pkj(CM.PiketWall** _Val)
	{
		return _Val;
	}
	/// <summary>
	/// Same pattern as the CM.OutputLine Allocate for 12-byte elements. The limit times 12 is 18446744073709551612.
	/// </summary>
	internal static unsafe Ogre.Vector3* Allocate(std.yc* _This, ulong _Count)
	{
		// With 12-byte elements, 341 elements make 4092 bytes and still use @new, while 342 make
		// 4104 bytes and use lxy.
		if (_Count > 1537228672809129301UL)
			lfd();

		var _Block_size = _Count * 12U;
		return ((Ogre.Vector3*)(((_Block_size == 0U) ? null : (_Block_size >= 4096U ? lxy(_Block_size) : @new(_Block_size)))));
	}
	/// <summary>
	/// Same pattern as the CM.OutputLine Allocate for 80-byte elements. This 80-byte stride is the one umi uses to index
	/// WallTriangle arrays.
	/// </summary>
	internal static unsafe CM.WallTriangle* Allocate(std.wq* _This, ulong _Count)
	{
		// With 80-byte elements, 51 elements are 4080 bytes through @new and 52 are 4160 bytes
		// through lxy.
		if (_Count > 230584300921369395UL)
			lfd();

		var _Block_size = _Count * 80U;
		return ((CM.WallTriangle*)(((_Block_size == 0U) ? null : (_Block_size >= 4096U ? lxy(_Block_size) : @new(_Block_size)))));
	}
	/// <summary>
	/// Same pattern as the CM.OutputLine Allocate for 28-byte elements. The limit times 28 is 18446744073709551600.
	/// </summary>
	internal static unsafe CM.EdgeInfo* Allocate(std.wt* _This, ulong _Count)
	{
		// With 28-byte elements, 146 elements are 4088 bytes through @new and 147 are 4116 bytes
		// through lxy.
		if (_Count > 658812288346769700UL)
			lfd();

		var _Block_size = _Count * 28U;
		return ((CM.EdgeInfo*)(((_Block_size == 0U) ? null : (_Block_size >= 4096U ? lxy(_Block_size) : @new(_Block_size)))));
	}
	/// <summary>
	/// Same pattern as the CM.OutputLine Allocate for 100-byte elements. The limit times 100 is 18446744073709551600.
	/// </summary>
	internal static unsafe CM.VerticeTriangle* Allocate(std.xh* _This, ulong _Count)
	{
		// With 100-byte elements, 40 elements are 4000 bytes through @new and 41 are 4100 bytes
		// through lxy.
		if (_Count > 184467440737095516UL)
			lfd();

		var _Block_size = _Count * 100U;
		return ((CM.VerticeTriangle*)(((_Block_size == 0U) ? null : (_Block_size >= 4096U ? lxy(_Block_size) : @new(_Block_size)))));
	}
	/// <summary>
	/// Same pattern as the CM.OutputLine Allocate for 16-byte elements. The limit times 16 is 18446744073709551600.
	/// </summary>
	internal static unsafe CM.PiketWall* Allocate(std.ia* _This, ulong _Count)
	{
		// With 16-byte elements, 255 elements are 4080 bytes through @new. At 256 elements the
		// block is exactly 4096 bytes, and because the test is >= it goes to lxy.
		if (_Count > 1152921504606846975UL)
			lfd();

		var _Block_size = _Count * 16U;
		return ((CM.PiketWall*)(((_Block_size == 0U) ? null : (_Block_size >= 4096U ? lxy(_Block_size) : @new(_Block_size)))));
	}
	/// <summary>
	/// Same pattern as the CM.OutputLine Allocate for 96-byte elements. The limit times 96 is 18446744073709551552.
	/// </summary>
	internal static unsafe CM.PiketInfo* Allocate(std.ib* _This, ulong _Count)
	{
		// With 96-byte elements, 42 elements are 4032 bytes through @new and 43 are 4128 bytes
		// through lxy.
		if (_Count > 192153584101141162UL)
			lfd();

		var _Block_size = _Count * 96U;
		return ((CM.PiketInfo*)(((_Block_size == 0U) ? null : (_Block_size >= 4096U ? lxy(_Block_size) : @new(_Block_size)))));
	}
	/// <summary>
	/// Same pattern as the CM.OutputLine Allocate for 12-byte elements, with the same limit as the Ogre.Vector3 one.
	/// </summary>
	internal static unsafe CM.Wall* Allocate(std.ic* _This, ulong _Count)
	{
		// Shares the 12-byte bounds of the Ogre.Vector3 overload, so 341 walls use @new and 342
		// walls use lxy.
		if (_Count > 1537228672809129301UL)
			lfd();

		var _Block_size = _Count * 12U;
		return ((CM.Wall*)(((_Block_size == 0U) ? null : (_Block_size >= 4096U ? lxy(_Block_size) : @new(_Block_size)))));
	}
	/// <summary>
	/// Same pattern as the CM.OutputLine Allocate for 8-byte pointer slots. The limit times 8 is 18446744073709551608.
	/// </summary>
	internal static unsafe CM.Piket** Allocate(std.ie* _This, ulong _Count)
	{
		// With 8-byte slots, 511 pointers are 4088 bytes through @new, and 512 pointers reach
		// exactly 4096 bytes and go to lxy.
		if (_Count > 2305843009213693951UL)
			lfd();

		var _Block_size = _Count * 8U;
		return ((CM.Piket**)(((_Block_size == 0U) ? null : (_Block_size >= 4096U ? lxy(_Block_size) : @new(_Block_size)))));
	}
	internal static unsafe std.wc* ups(std.aac* _This)
	{
		return ((std.wc*)_This);
	}
	internal static unsafe std.wn* pla(std.agm* _This)
	{
		return ((std.wn*)_This);
	}
	/// <summary>
	/// Same pattern as the CM.OutputLine Allocate for 40-byte elements. pps and psw free single elements of this size.
	/// </summary>
	internal static unsafe std.vi* Allocate(std.aeu* _This, ulong _Count)
	{
		// A single element is 40 bytes and always takes the @new path. The switch to lxy comes at
		// 103 elements, which is 4120 bytes, while 102 elements are 4080 bytes.
		if (_Count > 461168601842738790UL)
			lfd();

		var _Block_size = _Count * 40U;
		return ((std.vi*)(((_Block_size == 0U) ? null : (_Block_size >= 4096U ? lxy(_Block_size) : @new(_Block_size)))));
	}
	internal static unsafe std.zz** plc(std.zz** _Arg)
	{
		return _Arg;
	}
	/// <summary>
	/// Copies the CM.Piket pointer stored in _Src into _Ptr without touching the pointed-to object.
	/// The allocator argument is not read.
	/// </summary>
	internal static unsafe void Construct(std.wv* __unnamed000, CM.Piket** _Ptr, CM.Piket** _Src)
	{
		*((CM.Piket**)_Ptr) = *((CM.Piket**)_Src);
    }
	internal static unsafe void ple(std.zz** _Obj, std.zz** _Src)
	{
		*_Obj = *_Src;
    }
	internal static unsafe std.zz** plf(std.zz** _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.Wall* plg(CM.Wall* _Ptr)
	{
		return _Ptr;
	}
	/// <summary>
	/// Dereferences the slot and returns the CM.Wall pointer it holds, so _Val itself must not be
	/// null. plm, pmq, pmv, pmz, pns, poh, pox and ppe do the same for their types.
	/// </summary>
	internal static unsafe CM.Wall* pli(CM.Wall** _Val)
	{
		return *_Val;
	}
	internal static unsafe CM.Wall* plk(CM.Wall* _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.Wall* plm(CM.Wall** _Val)
	{
		return *_Val;
	}
	internal static unsafe std.si* plo(std.si* _Arg)
	{
		return _Arg;
	}
	/// <summary>
	/// Reads the float through val and returns the result of sqrtf on it, so val must point at a
	/// readable float.
	/// </summary>
	internal static unsafe float Sqrt(float* val)
	{
		return sqrtf(*val);
	}
	internal static unsafe std.vi** pls(std.vi** _Arg)
	{
		return _Arg;
	}
	internal static unsafe void Construct(std.aeu* __unnamed000, CM.PiketWall** _Ptr, CM.PiketWall** _Src)
	{
		*((CM.PiketWall**)_Ptr) = *((CM.PiketWall**)_Src);
    }
	/// <summary>
	/// Copies the pointer held in _Src into _Obj. ple, pme, pmi and pto repeat this for their own
	/// pointer types.
	/// </summary>
	internal static unsafe void Construct(std.vi** _Obj, std.vi** _Src)
	{
		*_Obj = *_Src;
    }
	internal static unsafe std.vi** plv(std.vi** _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.WallTriangle* plx(CM.WallTriangle** _Val)
	{
		return *_Val;
	}
	/// <summary>
	/// Tests whether val1 and val2 differ by at most epsilon, with both bounds included. For
	/// example, 1.0 and 1.05 with epsilon 0.1 give a difference of -0.05, which lies inside the
	/// range, so the result is true. A negative epsilon or a NaN operand means the two checks can
	/// never both pass, so the result is false.
	/// </summary>
	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool pac(float* val1, float* val2, float* epsilon)
	{
		return (((*val1) - (*val2)) >= -(*epsilon)) && (((*val1) - (*val2)) <= (*epsilon));
	}
	internal static unsafe std.ja** pmc(std.ja** _Arg)
	{
		return _Arg;
	}
	/// <summary>
	/// Copies the whole CM.OutputType value from _Src into _Ptr as one struct assignment. The
	/// allocator argument is unused.
	/// </summary>
	internal static unsafe void Construct(std.wz* __unnamed000, CM.OutputType* _Ptr, CM.OutputType* _Src)
	{
		*((CM.OutputType*)_Ptr) = *((CM.OutputType*)_Src);
    }
	internal static unsafe void pme(std.ja** _Obj, std.ja** _Src)
	{
		*_Obj = *_Src;
    }
	internal static unsafe std.ja** pmf(std.ja** _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.vz** pmg(std.vz** _Arg)
	{
		return _Arg;
	}
	/// <summary>
	/// Copies one int from _Src to _Ptr. The Construct overload for std.uy does the same.
	/// </summary>
	internal static unsafe void pmh(std.wb* __unnamed000, int* _Ptr, int* _Src)
	{
		*((int*)_Ptr) = *((int*)_Src);
    }
	internal static unsafe void pmi(std.vz** _Obj, std.vz** _Src)
	{
		*_Obj = *_Src;
    }
	internal static unsafe std.vz** pmj(std.vz** _Arg)
	{
		return _Arg;
	}
	/// <summary>
	/// Stores _This_arg in the first pointer slot of _This and returns _This, and pra reads that
	/// same slot back. The _Exact_args_t argument only selects this overload and is never read.
	/// </summary>
	internal static unsafe std.adf* pmk(std.adf* _This, std._Exact_args_t __unnamed000, int* _This_arg)
	{
		(*((int**)_This)) = _This_arg;
		return _This;
	}
	internal static unsafe std.vg** pmm(std.vg** _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.OutputLine* pmn(CM.OutputLine* _Val)
	{
		return _Val;
	}
	internal static unsafe CM.OutputLine* pmo(CM.OutputLine* _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.OutputLine* pmq(CM.OutputLine** _Val)
	{
		return *_Val;
	}
	internal static unsafe CM.OutputPoly* pms(CM.OutputPoly* _Val)
	{
		return _Val;
	}
	internal static unsafe CM.OutputPoly* pmt(CM.OutputPoly* _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.OutputPoly* pmv(CM.OutputPoly** _Val)
	{
		return *_Val;
	}
	internal static unsafe std.tn* pmx(std.tn* _Val)
	{
		return _Val;
	}
	internal static unsafe std.tn* pmz(std.tn** _Val)
	{
		return *_Val;
	}
	internal static unsafe void Construct(std.uy* __unnamed000, int* _Ptr, int* _Src)
	{
		*((int*)_Ptr) = *((int*)_Src);
    }
	internal static unsafe std.ts* pnd(std.ts* _Val)
	{
		return _Val;
	}
	internal static unsafe std.ts* png(std.ts* _Arg)
	{
		return _Arg;
	}
	/// <summary>
	/// Uses the same slot store as pmk, here for a CM.PiketWall** that prn reads back. pnk with
	/// prq, poo with psd, poq with psg and poz with psl follow the same pairing for their types.
	/// </summary>
	internal static unsafe std.adh* pni(std.adh* _This, std._Exact_args_t __unnamed000, CM.PiketWall** _This_arg)
	{
		(*((CM.PiketWall***)_This)) = _This_arg;
		return _This;
	}
	internal static unsafe std.adj* pnk(std.adj* _This, std._Exact_args_t __unnamed000, CM.Piket** _This_arg)
	{
		(*((CM.Piket***)_This)) = _This_arg;
		return _This;
	}
	internal static unsafe std.vk** pnn(std.vk** _Arg)
	{
		return _Arg;
	}
	internal static unsafe Ogre.Vector3* pnp(Ogre.Vector3* _Val)
	{
		return _Val;
	}
	internal static unsafe Ogre.Vector3* pnq(Ogre.Vector3* _Arg)
	{
		return _Arg;
	}
	internal static unsafe Ogre.Vector3* pns(Ogre.Vector3** _Val)
	{
		return *_Val;
	}
	internal static unsafe wykobi.uh* pnu(wykobi.uh* _Val)
	{
		return _Val;
	}
	internal static unsafe wykobi.uh* pnw(wykobi.uh* _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.WallTriangle* pny(CM.WallTriangle* _Val)
	{
		return _Val;
	}
	internal static unsafe CM.Piket** pnz(CM.Piket** _Val)
	{
		return _Val;
	}
	internal static unsafe CM.Piket** poa(CM.Piket** _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.Piket** pod(CM.Piket** _Arg)
	{
		return _Arg;
	}
	/// <summary>
	/// Performs the same pointer copy as the std.wv Construct, and prx and pst repeat it for their
	/// allocator types. The allocator argument is ignored in each.
	/// </summary>
	internal static unsafe void poe(std.up* __unnamed000, CM.Piket** _Ptr, CM.Piket** _Src)
	{
		*((CM.Piket**)_Ptr) = *((CM.Piket**)_Src);
    }
	internal static unsafe CM.EdgeInfo* pof(CM.EdgeInfo* _Val)
	{
		return _Val;
	}
	internal static unsafe CM.EdgeInfo* poh(CM.EdgeInfo** _Val)
	{
		return *_Val;
	}
	internal static unsafe CM.CrossPiketLineBesier3** poj(CM.CrossPiketLineBesier3** _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.CrossPiketLineBesier3* pol(CM.CrossPiketLineBesier3* _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.CrossPiketLineBesier3* pon(CM.CrossPiketLineBesier3* _Val)
	{
		return _Val;
	}
	internal static unsafe std.adl* poo(std.adl* _This, std._Exact_args_t __unnamed000, CM.OutputType* _This_arg)
	{
		(*((CM.OutputType**)_This)) = _This_arg;
		return _This;
	}
	internal static unsafe std.adn* poq(std.adn* _This, std._Exact_args_t __unnamed000, CM.Vertice* _This_arg)
	{
		(*((CM.Vertice**)_This)) = _This_arg;
		return _This;
	}
	internal static unsafe std.xe** pot(std.xe** _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.VerticeTriangle* pou(CM.VerticeTriangle* _Val)
	{
		return _Val;
	}
	internal static unsafe CM.VerticeTriangle* pox(CM.VerticeTriangle** _Val)
	{
		return *_Val;
	}
	internal static unsafe std.adp* poz(std.adp* _This, std._Exact_args_t __unnamed000, std.nj* _This_arg)
	{
		(*((std.nj**)_This)) = _This_arg;
		return _This;
	}
	internal static unsafe std.vr** ppb(std.vr** _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.PiketWall* ppc(CM.PiketWall* _Val)
	{
		return _Val;
	}
	internal static unsafe CM.PiketWall* ppe(CM.PiketWall** _Val)
	{
		return *_Val;
	}
	internal static unsafe CM.PiketInfo* ppg(CM.PiketInfo* _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.Piket** ppi(CM.Piket** _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.ri* ppl(std.ri* _Val)
	{
		return _Val;
	}
	internal static unsafe std.rj* ppm(std.rj* _Val)
	{
		return _Val;
	}
	internal static unsafe std.rk* ppn(std.rk* _Val)
	{
		return _Val;
	}
	internal static unsafe std.rl* ppo(std.rl* _Val)
	{
		return _Val;
	}
	internal static unsafe void pps(std.aeu* _Al, std.vi* _Ptr)
	{
		// Releases exactly one 40-byte element, the per-element size the std.vi Allocate allocates. With sized
		// delete the size passed has to match the allocation.
		delete(_Ptr, 40U);
	}
	internal static unsafe std.xl** ppt(std.xl** _Arg)
	{
		return _Arg;
	}
	internal static unsafe wykobi.uh* ppw(wykobi.uh* _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.wo* ppz(std.wo* _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.wa* pqb(std.wa* _Val)
	{
		return _Val;
	}
	/// <summary>
	/// Returns the byte size for _Count 120-byte elements. It uses the same limit as the CM.OutputPoly Allocate, so for
	/// any count it agrees with the block that one would allocate.
	/// </summary>
	internal static ulong GetSizeOfN120(ulong _Count)
	{
		// For any count this matches the size the CM.OutputPoly Allocate would request. For
		// example, 34 elements give 4080 bytes.
		if (_Count > 153722867280912930UL)
			lfd();

		return _Count * 120U;
	}
	/// <summary>
	/// Returns the byte size for 20-byte elements, with the same limit as the std.tn Allocate.
	/// </summary>
	internal static ulong GetSizeOfN20(ulong _Count)
	{
		if (_Count > 922337203685477580UL)
			lfd();

		return _Count * 20U;
	}
	internal static unsafe std.vj* pqe(std.vj* _Val)
	{
		return _Val;
	}
	/// <summary>
	/// Returns the byte size for 12-byte elements, with the same limit as the Ogre.Vector3 and CM.Wall Allocate.
	/// </summary>
	internal static ulong GetSizeOfN12(ulong _Count)
	{
		if (_Count > 1537228672809129301UL)
			lfd();

		return _Count * 12U;
	}
	/// <summary>
	/// Returns the byte size for 80-byte elements, with the same limit as the CM.WallTriangle Allocate.
	/// </summary>
	internal static ulong GetSizeOfN80(ulong _Count)
	{
		if (_Count > 230584300921369395UL)
			lfd();

		return _Count * 80U;
	}
	/// <summary>
	/// Returns the byte size for 28-byte elements, with the same limit as the CM.EdgeInfo Allocate.
	/// </summary>
	internal static ulong GetSizeOfN28(ulong _Count)
	{
		if (_Count > 658812288346769700UL)
			lfd();

		return _Count * 28U;
	}
	/// <summary>
	/// Returns the byte size for 100-byte elements, with the same limit as the CM.VerticeTriangle Allocate.
	/// </summary>
	internal static ulong GetSizeOfN100(ulong _Count)
	{
		if (_Count > 184467440737095516UL)
			lfd();

		return _Count * 100U;
	}
	/// <summary>
	/// Returns the byte size for 16-byte elements, with the same limit as the CM.PiketWall Allocate.
	/// </summary>
	internal static ulong GetSizeOfN16(ulong _Count)
	{
		if (_Count > 1152921504606846975UL)
			lfd();

		return _Count * 16U;
	}
	/// <summary>
	/// Returns the byte size for 96-byte elements, with the same limit as the CM.PiketInfo Allocate.
	/// </summary>
	internal static ulong GetSizeOfN96(ulong _Count)
	{
		if (_Count > 192153584101141162UL)
			lfd();

		return _Count * 96U;
	}
	internal static unsafe CM.Wall** pqo(CM.Wall** _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.Wall* pqq(CM.Wall* _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.Wall* pqs(CM.Wall* _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.vi** pqu(std.vi** _Val)
	{
		return _Val;
	}
	internal static unsafe CM.WallTriangle* pqw(CM.WallTriangle* _Arg)
	{
		return _Arg;
	}
	/// <summary>
	/// Writes _Arg into the first pointer slot of _This and returns _This for chaining. prl, pro,
	/// psb, pse and psj do the same for their pointer types.
	/// </summary>
	internal static unsafe std.agn* pqy(std.agn* _This, int* _Arg)
	{
		(*((int**)_This)) = _Arg;
		return _This;
	}
	/// <summary>
	/// Reads back the int pointer that pmk placed at the start of the tuple.
	/// </summary>
	internal static unsafe int* pra(std.adf* _Tuple)
	{
		return (*((int**)_Tuple));
	}
	internal static unsafe CM.OutputLine** prb(CM.OutputLine** _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.OutputLine* prd(CM.OutputLine* _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.OutputPoly** prf(CM.OutputPoly** _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.OutputPoly* prh(CM.OutputPoly* _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.tn** prj(std.tn** _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.ago* prl(std.ago* _This, CM.PiketWall** _Arg)
	{
		(*((CM.PiketWall***)_This)) = _Arg;
		return _This;
	}
	internal static unsafe CM.PiketWall** prn(std.adh* _Tuple)
	{
		return (*((CM.PiketWall***)_Tuple));
	}
	internal static unsafe std.agp* pro(std.agp* _This, CM.Piket** _Arg)
	{
		(*((CM.Piket***)_This)) = _Arg;
		return _This;
	}
	internal static unsafe CM.Piket** prq(std.adj* _Tuple)
	{
		return (*((CM.Piket***)_Tuple));
	}
	internal static unsafe Ogre.Vector3** prs(Ogre.Vector3** _Arg)
	{
		return _Arg;
	}
	internal static unsafe Ogre.Vector3* pru(Ogre.Vector3* _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.Piket** prw(CM.Piket** _Arg)
	{
		return _Arg;
	}
	internal static unsafe void prx(std.up* __unnamed000, CM.Piket** _Ptr, CM.Piket** _Src)
	{
		*((CM.Piket**)_Ptr) = *((CM.Piket**)_Src);
    }
	internal static unsafe CM.EdgeInfo** pry(CM.EdgeInfo** _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.agq* psb(std.agq* _This, CM.OutputType* _Arg)
	{
		(*((CM.OutputType**)_This)) = _Arg;
		return _This;
	}
	internal static unsafe CM.OutputType* psd(std.adl* _Tuple)
	{
		return (*((CM.OutputType**)_Tuple));
	}
	internal static unsafe std.agr* pse(std.agr* _This, CM.Vertice* _Arg)
	{
		(*((CM.Vertice**)_This)) = _Arg;
		return _This;
	}
	internal static unsafe CM.Vertice* psg(std.adn* _Tuple)
	{
		return (*((CM.Vertice**)_Tuple));
	}
	internal static unsafe CM.VerticeTriangle** psh(CM.VerticeTriangle** _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.ags* psj(std.ags* _This, std.nj* _Arg)
	{
		(*((std.nj**)_This)) = _Arg;
		return _This;
	}
	internal static unsafe std.nj* psl(std.adp* _Tuple)
	{
		return (*((std.nj**)_Tuple));
	}
	internal static unsafe CM.PiketWall** psm(CM.PiketWall** _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.PiketInfo* pso(CM.PiketInfo* _Arg)
	{
		return _Arg;
	}
	/// <summary>
	/// Passes the element copy to ula instead of copying bytes here. The std.ib argument is not
	/// used.
	/// </summary>
	internal static unsafe void psp(std.ib* __unnamed000, CM.PiketInfo* _Ptr, CM.PiketInfo* _Src)
    {
		ula(_Ptr, _Src);
	}
	internal static unsafe CM.Piket*** psq(CM.Piket*** _Arg)
	{
		return _Arg;
	}
	internal static unsafe CM.Piket** pss(CM.Piket** _Arg)
	{
		return _Arg;
	}
	internal static unsafe void pst(std.ie* __unnamed000, CM.Piket** _Ptr, CM.Piket** _Src)
	{
		*((CM.Piket**)_Ptr) = *((CM.Piket**)_Src);
    }
	internal static unsafe std.vi* Exchange(std.vi** _Val, std.vi** _New_val)
	{
		// Same exchange as the std.vz Exchange above, except the new value is read as a typed pointer with no cast.
		var _Old_val = *_Val;
		*_Val = *_New_val;
		return _Old_val;
	}
	internal static unsafe void psw(std.aeu* _Al, std.vi* _Ptr)
	{
		// Same as pps: releases one 40-byte element allocated through the std.vi Allocate.
		delete(_Ptr, 40U);
	}
	/// <summary>
	/// Casts _This to std.aeu, passes it to ptm, and stores the returned pointer in the first 8
	/// bytes of _This, replacing what was there.
	/// </summary>
	internal static unsafe void ptc(std.ua* _This)
	{
		(*((void**)_This)) = ptm(((std.aeu*)_This));
    }
	internal static unsafe int* ptd(int* _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.adf* pte(std.adf* _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.adh* ptf(std.adh* _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.adj* ptg(std.adj* _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.adl* pth(std.adl* _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.adn* pti(std.adn* _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.adp* ptj(std.adp* _Arg)
	{
		return _Arg;
	}
	internal static unsafe void pto(std.vi** _Obj, std.vi** _Src)
	{
		*_Obj = *_Src;
    }
	internal static unsafe std.aeu* ptq(std.aeu* _This)
	{
		return _This;
	}
	internal static unsafe std.vi** pts(std.vi** _Arg)
	{
		return _Arg;
	}
	/// <summary>
	/// Returns _Where unchanged and ignores the size, so construction happens in storage the caller
	/// already holds and nothing is allocated. The aw overload below behaves the same.
	/// </summary>
	internal static unsafe void* @new(ulong __unnamed000, void* _Where, aj.__clr_placement_new_t __unnamed002)
	{
		return _Where;
	}
	internal static unsafe CM.Debug* GetDebugInstance()
	{
		// The first call finds gae null, allocates a 1-byte block through @new and keeps it in
		// gae. Every later call skips this branch and returns that same pointer.
		if (gae == null)
			(gae) = ((CM.Debug*)@new(1U));

		return gae;
	}
	internal static unsafe void* @new(ulong __unnamed000, void* _Where, aw.__clr_placement_new_t __unnamed002)
	{
		return _Where;
	}
	/// <summary>
	/// Both fabsf and abs wrap Math.Abs for float, so -2.5 gives 2.5 and NaN stays NaN.
	/// </summary>
	internal static float fabsf(float _X){ return Math.Abs(_X); }
	internal static float abs(float _Xx){ return Math.Abs(_Xx); }
	/// <summary>
	/// Copies the first 4 bytes of r as a float into _This and returns _This so calls can be
	/// chained. LessThan and LessOrEqual compare the same float field.
	/// </summary>
	internal static unsafe Ogre.Radian* Assign(Ogre.Radian* _This, Ogre.Radian* r)
	{
		(*((float*)_This)) = (*((float*)r));
		return _This;
	}
	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool LessThan(Ogre.Radian* _This, Ogre.Radian* r)
	{
		return (*((float*)_This)) < (*((float*)r));
	}
	[return: MarshalAs(UnmanagedType.U1)]
	internal static unsafe bool LessOrEqual(Ogre.Radian* _This, Ogre.Radian* r)
	{
		return (*((float*)_This)) <= (*((float*)r));
	}
	/// <summary>
	/// Clamps values below 0 to 0 and values above 1 to 1, and maps anything in between to (cos((1
	/// - val) * PI) + 1) / 2, a curve that is flat at both ends. For example, 0 gives 0, 0.5 gives
	/// (0 + 1) / 2 = 0.5, and 1 gives 1. A NaN passes both clamps and comes back as NaN.
	/// </summary>
	internal static float CosineEase(float val)
	{
		return (val < 0) ? 0 : ((val > 1) ? 1 : (float)((Cos(((1.0 - val) * PI)) + 1) * 0.5));
	}
	/// <summary>
	/// Forwards both operands to mqn as std.tk pointers and returns _This, so the call can be used
	/// in a chained assignment.
	/// </summary>
	internal static unsafe std.tf* mgm(std.tf* _This, std.tf* _Right)
	{
		mqn(((std.tk*)_This), ((std.tk*)_Right));
		return _This;
	}
	/// <summary>
	/// Adds _Pos times 24, the CM.ExtWallProj stride, to the base address held in the first 8 bytes
	/// of _This. There is no bounds check, so _Pos must be below the element count. For example,
	/// _Pos 3 lands 72 bytes past the base.
	/// </summary>
	internal static unsafe CM.ExtWallProj* umf(std.ta* _This, ulong _Pos)
	{
		return ((CM.ExtWallProj*)((long)(_Pos * 24) + (*((long*)_This))));
	}
	/// <summary>
	/// As an example of this stride, _Pos 2 lands 160 bytes past the base address read from the
	/// first 8 bytes of _This.
	/// </summary>
	internal static unsafe CM.WallTriangle* umi(std.sy* _This, ulong _Pos)
	{
		// Indexes with the 80-byte WallTriangle stride used by its Allocate. _Pos must be below the element
		// count.
		return ((CM.WallTriangle*)((long)(_Pos * 80) + (*((long*)_This))));
	}
	internal static unsafe void pve(std.um* _This, std.un* _Val)
	{
		pwo(_This, _Val);
	}
	/// <summary>
	/// Reads the index through the pointer as a 64-bit value, multiplies it by 8 and adds the base
	/// stored at the start of _This. For example, index 5 gives the base plus 40 bytes.
	/// </summary>
	internal static unsafe wykobi.uh* ElementAt(wykobi.sp* _This, ulong* index)
	{
		return ((wykobi.uh*)((*((long*)index)) * 8 + (*((long*)_This))));
	}
	/// <summary>
	/// Copies the stored address in the first 8 bytes of _This into _Result and returns _Result.
	/// Begin below does the same for std.mp, producing an iterator at that address.
	/// </summary>
	internal static unsafe std.ub* moi(std.gb* _This, std.ub* _Result)
	{
		(*((long*)_Result)) = (*((long*)_This));
		return _Result;
	}
	internal static unsafe std.agu* Begin(std.mp* _This, std.agu* _Result)
	{
		(*((long*)_Result)) = (*((long*)_This));
		return _Result;
	}
	/// <summary>
	/// Leaves the insertion to pwy, which receives _Result, and then returns that same _Result
	/// pointer to the caller.
	/// </summary>
	internal static unsafe std.agu* Insert(std.mp* _This, std.agu* _Result, std.agv _Where, CM.WallProj* _Val)
	{
		pwy(_This, _Result, _Where, _Val);
		return _Result;
	}
	/// <summary>
	/// pvp and upz hand _Val to pxa and pxb respectively with the same container.
	/// </summary>
	internal static unsafe void pvp(std.mp* _This, CM.WallProj* _Val)
	{
		pxa(_This, _Val);
	}
	internal static unsafe void upz(std.mp* _This, CM.WallProj* _Val)
	{
		pxb(_This, _Val);
	}
	/// <summary>
	/// Stores _Parg as the iterator position. _Pvector is not read, so the iterator keeps no link
	/// to its container.
	/// </summary>
	internal static unsafe std.agu* ConstructIterator(std.agu* _This, CM.WallProj* _Parg, std._Container_base0* _Pvector)
	{
		(*((CM.WallProj**)_This)) = _Parg;
		return _This;
	}
	internal static unsafe wykobi.uh* ElementAt(std.uk* _This, ulong _Pos)
	{
		// Uses an 8-byte stride, the same as ElementAt, but takes the position by value.
		return ((wykobi.uh*)((long)(_Pos * 8) + (*((long*)_This))));
	}
	/// <summary>
	/// Moves the stored address by _Off elements of 16 bytes, the CM.WallProj stride. For example,
	/// _Off 3 adds 48 bytes, and a negative _Off moves backward. The std.agv overload below does
	/// the same.
	/// </summary>
	internal static unsafe std.agu* AddAssign(std.agu* _This, long _Off)
	{
		(*((long*)_This)) = (*((long*)_This)) + (_Off * 16);
		return _This;
	}
	internal static unsafe std.agv* ConstructIterator(std.agv* _This, CM.WallProj* _Parg, std._Container_base0* _Pvector)
	{
		(*((CM.WallProj**)_This)) = _Parg;
		return _This;
	}
	internal static unsafe void Destroy(std.mp* _This, CM.WallProj* _First, CM.WallProj* _Last)
	{
	}
	internal static unsafe std.wc* pvx(std.tk* _This, std.wc* _Result)
	{
		return _Result;
	}
	internal static unsafe std.agv* AddAssign(std.agv* _This, long _Off)
	{
		(*((long*)_This)) = (*((long*)_This)) + (_Off * 16);
		return _This;
	}
	internal static unsafe void VerifyOffset(std.agv* _This, long _Off)
	{
	}
	/// <summary>
	/// Exchanges two ints through a temporary. When both pointers name the same int, its value is
	/// left unchanged.
	/// </summary>
	internal static unsafe void Swap(int* _Left, int* _Right)
	{
		var _Tmp = (*((int*)_Left));
		(*((int*)_Left)) = (*((int*)_Right));
		(*((int*)_Right)) = _Tmp;
    }
	/// <summary>
	/// Reads the element pointer held at the start of the iterator. pwi and pwj do the same for
	/// std.ub iterators and return a CM.PiketWall pointer.
	/// </summary>
	internal static unsafe CM.WallProj* pwc(std.agu* _It)
	{
		return (*((CM.WallProj**)_It));
	}
	internal static unsafe CM.PiketWall* pwi(std.ub* _It)
	{
		return (*((CM.PiketWall**)_It));
	}
	internal static unsafe CM.PiketWall* pwj(std.ub* _It)
	{
		return (*((CM.PiketWall**)_It));
	}
	internal static unsafe std.tf* pwm(std.tf* _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.un* pwn(std.un* _Arg)
	{
		return _Arg;
	}
	internal static unsafe std.yf* pwp(std.yf* _Arg)
	{
		return _Arg;
	}
	/// <summary>
	/// Performs the same store-and-return-old exchange as the std.vz Exchange, here for std.un
	/// slots.
	/// </summary>
	internal static unsafe std.un* Exchange(std.un** _Val, void** _New_val)
	{
		var _Old_val = *_Val;
		*_Val = (std.un*)*_New_val;
		return _Old_val;
	}
	internal static unsafe std.kd* pwt(std.kd* _Val)
	{
		return _Val;
	}
	internal static unsafe std.ql* pwu(std.ql* _Val)
	{
		return _Val;
	}
}
