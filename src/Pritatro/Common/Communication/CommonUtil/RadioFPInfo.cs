/*
 * Tracks a radio's flash-pack layout as a sorted list of empty slot addresses and a map from
 * address to PackHeader. The add methods reject address 0 and duplicates and return whether they
 * changed anything; the update and delete methods return nothing. Map changes run under a lock on
 * the dictionary, and DeleteEmptySlot locks the list.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using Pritatro.Common.Communication.ProgrammingPackage;


namespace Pritatro.Common.Communication.CommonUtil
{
    [Serializable]
    [DataContract]
    public class RadioFPInfo
    {
        /// <summary>
        /// Both collections start empty and are get-only, so callers change them in place but
        /// cannot replace them.
        /// </summary>
        public RadioFPInfo()
        {
            EmptySlots = new List<uint>();
            RadioFlashPack = new Dictionary<uint, PackHeader>();
        }

        public List<uint> EmptySlots
        {
            get;
        }

        public Dictionary<uint, PackHeader> RadioFlashPack
        {
            get;
        }

        /// <summary>
        /// Returns false for slot 0 or for a slot already listed; otherwise it adds the slot and
        /// re-sorts, so adding 5 to [3, 8] gives [3, 5, 8].
        /// </summary>
        public bool AddSlots(uint emptyslot)
        {
            if (emptyslot==0)
            {
                return false;
            }
            else if (!EmptySlots.Contains(emptyslot))
            {
                EmptySlots.Add(emptyslot);
                EmptySlots.Sort();
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Returns false when address is 0, pack is null or the address is already mapped; an
        /// existing entry is never overwritten.
        /// </summary>
        public bool AddRadioFPInfo(uint address, PackHeader pack)
        {
            if (address == 0||pack==null)
            {
                return false;
            }
            else
            {
                lock (RadioFlashPack)
                {
                    if (!RadioFlashPack.ContainsKey(address))
                    {
                        RadioFlashPack.Add(address, pack);
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
                
            }
        }
        /// <summary>
        /// Removes oldAddr if present, then adds pack at newAddress unless that address is 0 or
        /// taken. So newAddress 0 only deletes, a taken newAddress still loses the old entry, and
        /// equal addresses replace the stored pack.
        /// </summary>
        public void UpdateRadioFPInfo(uint oldAddr,uint newAddress, PackHeader pack)
        {
            lock (RadioFlashPack)
                {
                    if (RadioFlashPack.ContainsKey(oldAddr))
                    {
                        RadioFlashPack.Remove(oldAddr);
                    }
                    if (!RadioFlashPack.ContainsKey(newAddress) && newAddress != 0)
                        {
                        RadioFlashPack.Add(newAddress, pack);
                    }
                }
            
        }

        /// <summary>
        /// An address that is not mapped is ignored.
        /// </summary>
        public void DeleteRadioFPInfo(uint address)
        {
            lock (RadioFlashPack)
            {
                if (RadioFlashPack.ContainsKey(address))
                {
                    RadioFlashPack.Remove(address);
                }
            }

        }
        /// <summary>
        /// Removing an element keeps the remaining list sorted.
        /// </summary>
        public void DeleteEmptySlot(uint addr)
        {
            lock (EmptySlots)
            {
                if (EmptySlots.Contains(addr))
                {
                    EmptySlots.Remove(addr);
                }
            }
        }
    }
}
