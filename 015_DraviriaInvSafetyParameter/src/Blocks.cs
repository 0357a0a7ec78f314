using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;

namespace Draviria.InvSafetyParameter
{
    /// <summary>
    /// The drive's safety parameter blocks by block number (1..MaxBlock). Values are stored
    /// little-endian at their definition's offset.
    /// </summary>
    [ComVisible(false)]
    public class Blocks
    {
        private SortedDictionary<int, byte[]> blocks = new SortedDictionary<int, byte[]>();

        public int Count
        {
            get { return blocks.Count; }
        }

        public void AddBlock(int id, byte[] data)
        {
            blocks[id] = data;
        }

        public byte[] GetBlock(int id)
        {
            return blocks[id];
        }

        /// <summary>Zero-filled blocks of the sizes the definitions give.</summary>
        public static Blocks CreateEmpty(ParameterDefinitions definitions)
        {
            Blocks ret = new Blocks();
            for (int id = 1; id <= definitions.MaxBlock; id++)
            {
                ret.AddBlock(id, new byte[definitions.GetBlockSizeTotal(id)]);
            }
            return ret;
        }

        public Blocks Clone()
        {
            Blocks ret = new Blocks();
            foreach (KeyValuePair<int, byte[]> pair in blocks)
            {
                ret.AddBlock(pair.Key, (byte[])pair.Value.Clone());
            }
            return ret;
        }

        /// <summary>A parameter's raw value; signed kinds are sign-extended from their size.</summary>
        public long GetValue(ParameterDefinition definition)
        {
            byte[] block = GetBlock(definition.Block);
            long value = 0;
            for (int i = definition.Size - 1; i >= 0; i--)
            {
                value = (value << 8) | block[definition.OffsetAddress + i];
            }
            if (definition.IsSigned && definition.Size < 8 && (value & (1L << (definition.Size * 8 - 1))) != 0)
            {
                value -= 1L << (definition.Size * 8);
            }
            return value;
        }

        public void SetValue(ParameterDefinition definition, long value)
        {
            byte[] block = GetBlock(definition.Block);
            for (int i = 0; i < definition.Size; i++)
            {
                block[definition.OffsetAddress + i] = (byte)(value >> (8 * i));
            }
        }

        /// <summary>CRC32 of the blocks before CRC32Block, taken in block order.</summary>
        private uint CalcCrc32(ParameterDefinitions definitions)
        {
            byte[] target = new byte[definitions.GetCrc32TargetSize()];
            int pos = 0;
            for (int id = 1; id < definitions.CRC32Block; id++)
            {
                byte[] block = GetBlock(id);
                Buffer.BlockCopy(block, 0, target, pos, block.Length);
                pos += block.Length;
            }
            return Utility.CaclCRC(target);
        }

        /// <summary>Stores the CRC32 little-endian at the head of block CRC32Block.</summary>
        public void SetCrc32(ParameterDefinitions definitions)
        {
            Buffer.BlockCopy(BitConverter.GetBytes(CalcCrc32(definitions)), 0, GetBlock(definitions.CRC32Block), 0, 4);
        }

        public bool CheckCrc32(ParameterDefinitions definitions)
        {
            return BitConverter.ToUInt32(GetBlock(definitions.CRC32Block), 0) == CalcCrc32(definitions);
        }
    }
}
