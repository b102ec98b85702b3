/*
 * Plain data holder for one logged event, with nested enums for its kind and victory category;
 * both enum-typed properties are nullable, so either may be left unset.
 */
using System;

namespace CommonLib.DCSModels
{
    public class LogEvent
    {
        public string id { get; set; }
        public DateTime time { get; set; }
        public EventType? type { get; set; }
        public VictoryType? victType { get; set; }
        public bool unkVictType { get; set; }
        public int allegianceId { get; set; }
        public string vehicleType { get; set; }
        public string originalVehicleType { get; set; }
        public string description { get; set; }
        public bool playerVictory { get; set; }
        public int hits { get; set; }
        public int hitsPlayer { get; set; }
        public int kills { get; set; }
        public int shotings { get; set; }
        /// <summary>
        /// Members take implicit values in declared order, Refuel 0 through Landing 10, so
        /// reordering them shifts their numbers.
        /// </summary>
        public enum EventType
        {
            Refuel, Rearm, Shot, Hit, Kill, Gunfire, Eject, Dead, ShotDown, Takeoff, Landing
        }
        public enum VictoryType
        {
            Air, Baloon, Ground, Facility, Ship
        }
    }
}
