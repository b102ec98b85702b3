using CommonLib.DataAccessLayer;
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Globalization;

namespace CommonLib.IL2Models
{
    /// <summary>
    /// Class represents mission report. it should contains mission events parsed from mission report files.
    /// </summary>
    public class MissionReport
    {
        /// <summary>
        /// Base mission path without part of the path (xxx[123].txt).
        /// </summary>
        public string basePath { get; set; }

        /// <summary>
        /// Mission file
        /// </summary>
        public string mission { get; set; }

        /// <summary>
        /// Player ID of the report (ID from AType:50 mission report event)
        /// </summary>
        public int playerId { get; set; }

        /// <summary>
        /// Mission type
        /// </summary>
        public string missionType { get; set; }

        /// <summary>
        /// Player plane
        /// </summary>
        public string planeType { get; set; }

        /// <summary>
        /// Mission start date and time
        /// </summary>
        public DateTime missionDateTime { get; set; }

        /// <summary>
        /// List of events in the mission
        /// </summary>
        public List<MissionEvent> events { get; set; }

        /// <summary>
        /// Default constructor
        /// </summary>
        /// <param name="basePathIn">Base mission path without part of the path (xxx[123].txt).</param>
        /// <param name="missionIn">Mission file name.</param>
        public MissionReport(string basePathIn, string missionIn)
        {
            basePath = basePathIn;
            mission = missionIn;
         }

        /// <summary>
        /// Performs parsing of the mission
        /// </summary>
        public void parse()
        {
            // The list is rebuilt on each call, so calling parse again rereads every part instead
            // of appending duplicates.
            events = new List<MissionEvent>();
            // Part files are ordered by the number between the brackets, not by name, so "[10]"
            // comes after "[2]". Double.Parse uses the current culture and throws if the bracket
            // text is not a number.
            var parts = Directory.GetFiles(basePath, mission + "[*].txt").OrderBy(x => Double.Parse(x.Substring(x.IndexOf("[") + 1, x.IndexOf("]") - x.IndexOf("[") - 1))).ToList();
            foreach (var part in parts)
            {
                events.AddRange(readMissionPart(part));
            }
            // FirstOrDefault returns null when no part holds a mission start line, and the next
            // line then throws a NullReferenceException.
            MissionEvent beginEvent = events.FirstOrDefault(x => x.eventType == MissionEvent.EventType.MissionStart);
            missionDateTime = beginEvent.missionDateTime;
            missionType = beginEvent.missionType;
            // Player plane events with a blank name are skipped. If none is left, playerEvent is
            // null and the next line throws.
            MissionEvent playerEvent = events.FirstOrDefault(x => x.eventType == MissionEvent.EventType.PlayerPlane && x.name.Trim()!="");
            planeType = playerEvent.planeType;
            // The player ID comes from PLID, the field kill and hit events use as their initiator.
            playerId = playerEvent.initiatorId;
        }

        /// <summary>
        /// Reads single mission part
        /// </summary>
        /// <param name="missionPartPath">Path to the mission part file</param>
        /// <returns>List of mission events in this part of report</returns>
        private static List<MissionEvent> readMissionPart(string missionPartPath)
        {
            // ReadLines streams the file lazily, and every line, including a blank one, is turned
            // into an event.
            IEnumerable<string> missionPart = File.ReadLines(missionPartPath);
            List<MissionEvent> missionEvents = new List<MissionEvent>();
            foreach (string line in missionPart)
            {
                MissionEvent currentEvent = new MissionEvent(line);
                missionEvents.Add(currentEvent);
            }
            return missionEvents;
        }
    }

    /// <summary>
    /// Class represents single mission event.
    /// </summary>
    public class MissionEvent
    {
        /// <summary>
        /// Time of event from mission start
        /// </summary>
        public int time { get; set; }

        /// <summary>
        /// Event type
        /// </summary>
        public EventType eventType { get; set; }


        /// <summary>
        /// Initiator object ID (in kills this id should match the player plane ID)
        /// </summary>
        public int initiatorId { get; set; }


        /// <summary>
        /// Target object ID
        /// </summary>
        public int targetId { get; set; }

        /// <summary>
        /// Damage caused
        /// </summary>
        public double damage { get; set; }

        /// <summary>
        /// Object country
        /// </summary>
        public Country country { get; set; }

        /// <summary>
        /// Date and time of the event (available only for mission start event)
        /// </summary>
        public DateTime missionDateTime { get; set; }

        /// <summary>
        /// Mission type (available only for mission start event)
        /// </summary>
        public string missionType { get; set; }

        /// <summary>
        /// Plane type (available only for player plane and object spawn events)
        /// </summary>
        public string planeType { get; set; }

        /// <summary>
        /// Name of the initiator (available only for plane or ground object inits)
        /// </summary>
        public string name { get; set; }

        /// <summary>
        /// raw source data of the event from mission report.
        /// </summary>
        public string rawData { get; set; }

        /// <summary>
        /// Default constructor
        /// </summary>
        /// <param name="line">Single mission report event line</param>
        public MissionEvent(string line)
        {
            rawData = line;
            // Fields are found by their "KEY:" prefix, not by position, so their order in the line
            // does not matter. A missing field makes FirstOrDefault return null, and Replace then
            // throws.
            var splitLine = line.Split(" ".ToCharArray());
            // T is an integer offset from mission start. A value outside the int range throws an
            // OverflowException.
            time = int.Parse(splitLine.FirstOrDefault(x=>x.StartsWith("T:")).Replace("T:",""));
            // AType is cast straight to EventType, so the log's numbering must match the enum
            // order. Unknown numbers still cast and fall through to the default case.
            eventType = (EventType)Int32.Parse(splitLine.FirstOrDefault(x=>x.StartsWith("AType:")).Replace("AType:","")); 
            switch (eventType)
            {
                case EventType.Hit:
                case EventType.Kill:
                    initiatorId = Int32.Parse(splitLine.FirstOrDefault(x => x.StartsWith("AID:")).Replace("AID:", ""));
                    targetId = Int32.Parse(splitLine.FirstOrDefault(x => x.StartsWith("TID:")).Replace("TID:", ""));
                    break;
                case EventType.Damage:
                    initiatorId = Int32.Parse(splitLine.FirstOrDefault(x => x.StartsWith("AID:")).Replace("AID:", ""));
                    targetId = Int32.Parse(splitLine.FirstOrDefault(x => x.StartsWith("TID:")).Replace("TID:", ""));
                    // DMG is parsed with the invariant culture so that "0.25" reads the same under
                    // any system locale.
                    damage = Double.Parse(splitLine.FirstOrDefault(x => x.StartsWith("DMG:")).Replace("DMG:", ""),CultureInfo.InvariantCulture);
                    break;
                case EventType.AirfieldInfo:
                    initiatorId = int.Parse(splitLine.FirstOrDefault(x => x.StartsWith("AID:")).Replace("AID:", ""));
                    country = (Country)Int32.Parse(splitLine.FirstOrDefault(x => x.StartsWith("COUNTRY:")).Replace("COUNTRY:", ""));
                    break;
                case EventType.TakeOff:
                case EventType.Landing:
                    initiatorId = int.Parse(splitLine.FirstOrDefault(x => x.StartsWith("PID:")).Replace("PID:", ""));
                    break;
                case EventType.MissionStart:
                    // The single-digit patterns accept both "1942.5.3 8:0:0" and "1942.05.03
                    // 08:00:00".
                    missionDateTime = DateTime.ParseExact(splitLine.FirstOrDefault(x => x.StartsWith("GDate:")).Replace("GDate:", "") + " " + splitLine.FirstOrDefault(x => x.StartsWith("GTime:")).Replace("GTime:", ""), "yyyy.M.d H:m:s", CultureInfo.InvariantCulture);
                    // Each mission start line runs a database query to turn GType into a name. If
                    // nothing matches, the result depends on queryCommandScalar.
                    missionType = getMissionType(int.Parse(splitLine.FirstOrDefault(x => x.StartsWith("GType:")).Replace("GType:", "")));
                    break;
                case EventType.BotEjectLeave:
                    initiatorId = int.Parse(splitLine.FirstOrDefault(x => x.StartsWith("BOTID:")).Replace("BOTID:", ""));
                    break;
                case EventType.PlayerPlane:
                    initiatorId = int.Parse(splitLine.FirstOrDefault(x => x.StartsWith("PLID:")).Replace("PLID:", ""));
                    // Splitting on ':' leaves text such as "Bf 109 G-2 COUNTRY", so the piece
                    // ending in COUNTRY holds the plane type, and the last match wins.
                    foreach (string entry in line.Split(":".ToCharArray()))
                    {
                        if (entry.EndsWith("COUNTRY"))
                        {
                            planeType = entry.Replace(" COUNTRY", "");
                        }
                    }
                    foreach (string entry in line.Split(":".ToCharArray()))
                    {
                        if (entry.EndsWith("TYPE"))
                        {
                            // The piece before TYPE is cut at the first comma to keep only the
                            // name.
                            name = entry.Replace(" TYPE", "").Split(",".ToCharArray())[0];
                        }
                    }
                    // The int is cast to Country unchecked. A code with no named member is still
                    // stored as a bare number.
                    country = (Country)Int32.Parse(splitLine.FirstOrDefault(x => x.StartsWith("COUNTRY:")).Replace("COUNTRY:", ""));
                    break;
                case EventType.ObjectSpawned:
                    // StartsWith("ID:") would also match a field such as "ID:" inside a longer key
                    // only if that key starts with "ID:". Here the first such field is taken.
                    initiatorId = int.Parse(splitLine.FirstOrDefault(x => x.StartsWith("ID:")).Replace("ID:", ""));
                    foreach (string entry in line.Split(":".ToCharArray()))
                    {
                        if (entry.EndsWith("COUNTRY"))
                        {
                            planeType = entry.Replace(" COUNTRY","");
                        }
                    }
                    foreach (string entry in line.Split(":".ToCharArray()))
                    {
                        if (entry.EndsWith("PID"))
                        {
                            // For spawns the name is the piece before PID, cut at the first comma.
                            name = entry.Replace(" PID","").Split(",".ToCharArray())[0];
                        }
                    }
                    country = (Country)Int32.Parse(splitLine.FirstOrDefault(x => x.StartsWith("COUNTRY:")).Replace("COUNTRY:", ""));
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Get mission type
        /// </summary>
        /// <param name="type">mission type ID</param>
        /// <returns>Mission type string</returns>
        private static string getMissionType(int type)
        {
            Database db = new Database();
            string commandString = @"SELECT missionName FROM il2GBMissionTypes WHERE id = @param0;";
            return db.queryCommandScalar(commandString, new string[] { type.ToString() });
        }

        /// <summary>
        /// Mission event types
        /// </summary>
        public enum EventType
        {
            MissionStart, 
            Hit, 
            Damage, 
            Kill, 
            PlayerMissionEnd, 
            TakeOff, 
            Landing, 
            MissionEnd, 
            MissionObjective, 
            AirfieldInfo, 
            PlayerPlane, 
            GroupInit, 
            ObjectSpawned, 
            InfluenceAreaHeader, 
            InfluenceAreaBoundary, 
            LogVersion, 
            BotUninit, 
            PosChanged, 
            BotEjectLeave,
            RoundEnd,
            Join,
            Leave,
            None,
            All
                   
        }

        /// <summary>
        /// Mission country types.
        /// </summary>
        public enum Country
        {
            VVS = 101, 
            RAF = 102, 
            USAAF = 103, 
            Luftwaffe = 201, 
            Luftstreitkrafte = 401
        }
    }
}
