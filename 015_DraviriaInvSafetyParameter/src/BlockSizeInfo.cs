/*
 * Holds the sizes of the data part and the blank part of one block read unit; the total is their
 * sum, 24 + 0 = 24 by default. Negative sizes throw ArgumentOutOfRangeException, and the
 * constructor also goes through these setters. SizeTotal is computed on every read, so it reflects
 * later changes to either part.
 */
using System;
namespace Draviria.InvSafetyParameter
{
	/// <summary>
	/// ブロック読込時の単位の定義情報
	/// </summary>
	public class BlockSizeInfo
	{
		public const int DefaultSizeData = 24;
		public const int DefaultSizeBlank = 0;
		public const int DefaultsizeTotal = DefaultSizeData + DefaultSizeBlank;
		private int _SizeData = DefaultSizeData;
		public int SizeData
		{
			get
			{
				return _SizeData;
			}
			set
			{
				if (value < 0)
				{
					throw new ArgumentOutOfRangeException();
				}
				_SizeData = value;
			}
		}
		private int _SizeBlank = DefaultSizeBlank;
		public int SizeBlank
		{
			get
			{
				return _SizeBlank;
			}
			set
			{
				if (value < 0)
				{
					throw new ArgumentOutOfRangeException();
				}
				_SizeBlank = value;
			}
		}

		public int SizeTotal
		{
			get
			{
				return _SizeData + _SizeBlank;
			}
		}

		public BlockSizeInfo(int sizeData, int sizeBlank)
		{
			this.SizeData = sizeData;
			this.SizeBlank = sizeBlank;
		}
	}
}
