/*
 * Declares flag and value enumerations for image list drawing, shell icon state, system image list
 * sizes and license types. The three [Flags] enums combine bitwise, for example ILD_TRANSPARENT |
 * ILD_SELECTED gives 0x5.
 */
using System;


namespace Win32Library
{
	[Flags]
	public enum ImageListDrawItemConstants
	{
		ILD_NORMAL = 0x0,
		ILD_TRANSPARENT = 0x1,
		ILD_BLEND25 = 0x2,
		ILD_SELECTED = 0x4,
		ILD_MASK  = 0x0010,
		ILD_IMAGE  = 0x0020,
		ILD_ROP   = 0x0040,
		ILD_PRESERVEALPHA = 0x1000,
		ILD_SCALE  = 0x2000,
		ILD_DPISCALE = 0x4000
	}
	[Flags]
	public enum ImageListDrawStateConstants
	{
		ILS_NORMAL = 0x00000000,
		ILS_GLOW = 0x00000001,
		ILS_SHADOW = 0x00000002,
		ILS_SATURATE = 0x00000004,
		ILS_ALPHA = 0x00000008
	}
	[Flags]
	public enum ShellIconStateConstants
	{
		ShellIconStateNormal = 0x0,
		ShellIconStateLinkOverlay = 0x8000,
		ShellIconStateSelected = 0x10000,
		ShellIconStateOpen = 0x2,
		ShellIconAddOverlays = 0x00000020
	}
	public enum SysImageListSize
	{
		largeIcons = 0x00000000, smallIcons = 0x00000001, extraLargeIcons = 0x00000002}
		;
	/// <summary>
	/// Organizer is 0, so it is the default value of an unassigned field of this type.
	/// </summary>
	public enum JalrolioLicenseType
	{
		Organizer = 0,
		None = 1,
		Demo = 2,
		Annual = 3,
		Lifetime = 4,
		Other = 5
	}
}
