/*
 * Stores parsed flight-log missions and reads reference data for them, all through the Database
 * helper with positional @paramN strings. sendOnline writes one sortie row first and uses the id
 * it returns to link that sortie's victories, LSO grades and mission rating. It then calls
 * updateCharacterTotals, which recounts the character's figures from the stored rows and passes
 * its open connection to updateUserTotals to sum them per user. The remaining methods are
 * independent: the readers map query rows into model lists, and the small writers swallow their
 * own errors. Most methods create their own Database; only updateUserTotals borrows its caller's.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;
using System.Collections.Generic;
using CommonLib.DCSModels;

namespace CommonLib.DataAccessLayer
{
    /// <summary>
    /// Holds only static methods and no fields, so calls share no state except the database rows
    /// they read and write.
    /// </summary>
    public class MainDAL
    {
        /// <summary>
        /// Writes a finished mission in one pass on a single connection opened and closed here. The
        /// sortie insert must come first, because the int it returns becomes the sortieId or
        /// missionId of every later row. If a later insert throws, the rows already written stay
        /// and close is never reached. The character totals are refreshed afterwards on a separate
        /// connection.
        /// </summary>
        public static void sendOnline(LogFile mission) 
        {
            // Positional parameters, so the string array passed at the insert must list its values
            // in exactly this @param0..@param8 order. type is fixed to 'Sortie', which is the
            // filter used by every sortie count, sum and list elsewhere in this class.
            string sortieQuery = "INSERT INTO events SET " +
                "datetime = @param0," +
                "type = 'Sortie'," +
                "description = @param1," +
                "characterId = @param2," +
                "result = @param3," +
                "timestamp = @param4," +
                "flightTime = @param5, " +
                "aircraftId = @param6, " +
                "training = @param7, " +
                "important = @param8, " +
                "syncApp = 1;";
            // NULLIF turns the training flag "0" into SQL NULL and leaves "1" as is. Rows from
            // non-training sorties therefore have training IS NULL, which is what
            // updateCharacterTotals counts.
            string victoryQuery = "INSERT INTO victories SET " +
                "datetime = @param0, " +
                "type = @param1, " +
                "vehicleType = @param2, " +
                "allegianceId = @param3, " +
                "characterId = @param4, " +
                "sortieId = @param5, " +
                "timestamp = @param6, " +
                "description = @param7, " +
                "training = NULLIF(@param8, '0'), " +
                "syncApp = 1;";
            // Same columns and parameter order as victoryQuery, plus pilotRankId set to 0. Used
            // only for Air kills.
            string pilotQuery = "INSERT INTO victories SET " +
                "datetime = @param0, " +
                "type = @param1, " +
                "vehicleType = @param2, " +
                "allegianceId = @param3, " +
                "characterId = @param4, " +
                "sortieId = @param5, " +
                "timestamp = @param6, " +
                "description = @param7, " +
                "syncApp = 1, " +
                "training = NULLIF(@param8, '0'), " +
                "pilotRankId = 0;";
            // Its last parameter is the sortie id, so each grade is tied to the sortie inserted
            // just before.
            string lsoQuery = "INSERT INTO lsoGrades SET " +
                "characterId = @param0, " +
                "grade = @param1, " +
                "points = @param2, " +
                "fullgrade = @param3, " +
                "datetime = @param4, " +
                "timestamp = @param5, " +
                "sortieId = @param6; ";
            // One rating row per sortie. missionId receives the sortie id, and theater takes the
            // mission's theater text as given.
            string missionQuery = "INSERT INTO missionRatings SET " +
                "missionId = @param0, " +
                "characterId = @param1, " +
                "hitsShots = @param2, " +
                "hitsHits = @param3, " +
                "hitsKills = @param4, " +
                "killsShots = @param5, " +
                "killsHits = @param6, " +
                "killsKills = @param7, " +
                "risk = @param8, " +
                "theater = @param9;";


            Database conn = new Database();

            // Every branch below overwrites this initial value. Any result other than Success or
            // Draw is stored as "Failure".
            string missionResult = "NULL";
            if(mission.result == LogFile.Result.Success)
            {
                missionResult = "Success";
            } else if(mission.result == LogFile.Result.Draw)
            {
                missionResult = "Draw";
            } else
            {
                missionResult = "Failure";
            }


            // Flags are kept as "0"/"1" strings because every parameter is passed as a string.
            // training is reused for the victory rows, where NULLIF maps "0" to NULL.
            string training = "0", important = "0";
            if(mission.training == true)
            {
                training = "1";
            }

            if (mission.important == true)
            {
                important = "1";
            }

            // The ...In calls below run between this open and the close further down.
            conn.open();

            // Dates use the "yyyy-MM-dd HH:mm:ss" pattern with 24-hour time. The returned id is
            // reused as the foreign key for the victory, LSO and mission-rating inserts that
            // follow.
            int id = conn.insertCommandIn(sortieQuery, new string[]
            {
                mission.missionDateTime.ToString("yyyy-MM-dd HH:mm:ss"),
                mission.proposedDescription,
                mission.characterId.ToString(),
                missionResult,
                mission.timestamp.ToString("yyyy-MM-dd HH:mm:ss"),
                mission.flightTime.ToString(),
                mission.aircraftId.ToString(),
                training,
                important
            });

            // Suggestions are checked for every event in the list. Rows are inserted only for Kill
            // events, so hits can produce a suggestion but no victory row.
            foreach(LogEvent victory in mission.victoriesAndHits)
            {
                // Fires when the vehicle type differs from the original log text or the victory
                // type was unknown. sendVictorySuggestion uses its own Database and ignores
                // failures, so this never interrupts the sortie writes.
                if(victory.vehicleType != victory.originalVehicleType || victory.unkVictType)
                {
                    sendVictorySuggestion(victory.originalVehicleType, victory.vehicleType, victory.victType);
                }

                if(victory.type == LogEvent.EventType.Kill)
                {
                    // Air kills go through pilotQuery, which also sets pilotRankId = 0. Every
                    // other victory type uses victoryQuery. Both receive the same nine values in
                    // the same order.
                    if (victory.victType == LogEvent.VictoryType.Air)
                    {
                        conn.insertCommandIn(pilotQuery, new string[]
                        {
                            victory.time.ToString("yyyy-MM-dd HH:mm:ss"),
                            victory.victType.ToString(),
                            victory.vehicleType,
                            victory.allegianceId.ToString(),
                            mission.characterId.ToString(),
                            id.ToString(),
                            mission.timestamp.ToString("yyyy-MM-dd HH:mm:ss"),
                            victory.description,
                            training
                        });
                    }
                    else
                    {
                        conn.insertCommandIn(victoryQuery, new string[]
                        {
                            victory.time.ToString("yyyy-MM-dd HH:mm:ss"),
                            victory.victType.ToString(),
                            victory.vehicleType,
                            victory.allegianceId.ToString(),
                            mission.characterId.ToString(),
                            id.ToString(),
                            mission.timestamp.ToString("yyyy-MM-dd HH:mm:ss"),
                            victory.description,
                            training
                        });
                    }

                }
            }

            // Replace swaps a comma decimal separator for a dot, so under a comma culture 3,5 is
            // sent as 3.5.
            foreach(LsoGrade grade in mission.LSO)
            {
                conn.insertCommandIn(lsoQuery, new string[]
                {
                    mission.characterId.ToString(),
                    grade.grade,
                    grade.points.ToString().Replace(",", "."),
                    grade.fullGrade,
                    grade.datetime.ToString("yyyy-MM-dd HH:mm:ss"),
                    grade.timestamp.ToString("yyyy-MM-dd HH:mm:ss"),
                    id.ToString()
                });
            }
            
            // Inserted after the victories and grades but still before close, with the same sortie
            // id in the first slot.
            conn.insertCommandIn(missionQuery, new string[]
            {
                id.ToString(),
                mission.characterId.ToString(),
                mission.hitsShots.ToString(),
                mission.hitsHits.ToString(),
                mission.hitsKills.ToString(),
                mission.killsShots.ToString(),
                mission.killsHits.ToString(),
                mission.killsKills.ToString(),
                mission.risk.ToString(),
                mission.missionTheater
            });

            // Closed before the totals update, which opens its own connection.
            conn.close();

            // The bool result is ignored, so a failed recount leaves the character and user totals
            // stale without any error reaching the caller.
            updateCharacterTotals(mission.characterId);
        }

        /// <summary>
        /// Recomputes the character's totals from scratch from the events and victories tables
        /// instead of adding to the old values. Re-running it after edits is therefore consistent.
        /// Victory counts skip training rows (training IS NULL). Any exception closes the
        /// connection and returns false. Returns true only after the character UPDATE and the user
        /// roll-up call have run.
        /// </summary>
        public static bool updateCharacterTotals(int characterId)
        {
            Database conn = new Database();
            try
            {
                conn.open();
                // count() always yields a number, so int.Parse is applied directly. A character
                // with no sorties gets 0.
                int totSort = int.Parse(conn.queryCommandScalarIn("SELECT count(id) FROM events WHERE characterId = @param0 AND type = 'Sortie'",
                                                new string[] { characterId.ToString() }));

                int totSuccSort = int.Parse(conn.queryCommandScalarIn("SELECT count(id) FROM events WHERE characterId = @param0 AND type = 'Sortie' AND result = 'Success'",
                                                    new string[] { characterId.ToString() }));

                int totMinutes = 0;
                // SUM returns no value when there are no sortie rows. The code treats an empty
                // string result as 0 minutes instead of parsing it.
                string res = conn.queryCommandScalarIn("SELECT SUM(flightTime) FROM events WHERE characterId = @param0 AND type = 'Sortie'",
                                                new string[] { characterId.ToString() });

                if (res != "")
                {
                    totMinutes += int.Parse(res);
                }
                

                // The type strings must match what sendOnline stored from victType.ToString(),
                // including the 'Baloon' spelling of the enum member.
                int airDest = int.Parse(conn.queryCommandScalarIn("SELECT count(id) FROM victories WHERE characterId = @param0 AND training IS NULL AND type = 'Air'",
                                                new string[] { characterId.ToString() }));

                int balDest = int.Parse(conn.queryCommandScalarIn("SELECT count(id) FROM victories WHERE characterId = @param0 AND training IS NULL AND type = 'Baloon'",
                                                new string[] { characterId.ToString() }));

                int vehDest = int.Parse(conn.queryCommandScalarIn("SELECT count(id) FROM victories WHERE characterId = @param0 AND training IS NULL AND type = 'Ground'",
                                                new string[] { characterId.ToString() }));

                int shiDest = int.Parse(conn.queryCommandScalarIn("SELECT count(id) FROM victories WHERE characterId = @param0 AND training IS NULL AND type = 'Ship'",
                                                new string[] { characterId.ToString() }));

                int facDest = int.Parse(conn.queryCommandScalarIn("SELECT count(id) FROM victories WHERE characterId = @param0 AND training IS NULL AND type = 'Facility'",
                                                new string[] { characterId.ToString() }));

                uint tonnageDest = 0;
                // TryParse leaves tonnageDest at 0 when the sum is empty or not a valid unsigned
                // number, so no empty check is needed here.
                uint.TryParse(conn.queryCommandScalarIn("SELECT SUM(victories.tonnage) FROM victories WHERE characterId = @param0 AND type = 'Ship' AND training IS NULL",
                                                new string[] { characterId.ToString() }), out tonnageDest);



                // Array order must match @param0..@param9 in the UPDATE below. characterId comes
                // last for the WHERE clause.
                string[] paramsToSend =
                {
                    totSort.ToString(),
                    totSuccSort.ToString(),
                    totMinutes.ToString(),
                    airDest.ToString(),
                    balDest.ToString(),
                    vehDest.ToString(),
                    shiDest.ToString(),
                    facDest.ToString(),
                    tonnageDest.ToString(),
                    characterId.ToString()
                };

                conn.nonQueryCommandIn("UPDATE characters SET totSort = @param0, totSuccSort = @param1, totMinutes = @param2, airDest = @param3, balDest = @param4, vehDest = @param5, shiDest = @param6, facDest = @param7, tonnageDest = @param8 WHERE id = @param9;",
                                    paramsToSend);

                // If the character row is missing, the userId lookup throws and the catch returns
                // false. The bool result of updateUserTotals is ignored, so a failed user roll-up
                // still leaves this method returning true.
                updateUserTotals(int.Parse(conn.queryCommandScalarIn("SELECT userId FROM characters WHERE id = @param0",
                                                                    new string[] { characterId.ToString() })), conn);

                conn.close();
            }
            catch
            {
                conn.close();
                return false;
            }

            return true;
        }

        /// <summary>
        /// Sums the per-character totals of every character owned by the user, including the unk*
        /// columns that updateCharacterTotals does not write, and stores them on the user row. It
        /// neither opens nor closes conn, so the caller must pass an open connection and close it
        /// afterwards. Any exception returns false before or after the UPDATE runs.
        /// </summary>
        public static bool updateUserTotals(int userId, Database conn)
        {
            
            try
            {
                // These sums are parsed without an empty check. If SUM yields nothing, for example
                // when the user has no characters, int.Parse throws and the method returns false
                // before updating anything.
                int totSort = int.Parse(conn.queryCommandScalarIn("SELECT SUM(totSort) FROM characters WHERE userId = @param0",
                                                                    new string[] { userId.ToString() }));

                int totSuccSort = int.Parse(conn.queryCommandScalarIn("SELECT SUM(totSuccSort) FROM characters WHERE userId = @param0",
                                                                    new string[] { userId.ToString() }));

                int unkTotSort = int.Parse(conn.queryCommandScalarIn("SELECT SUM(unkTotSort) FROM characters WHERE userId = @param0",
                                                                    new string[] { userId.ToString() }));

                int unkTotSuccSort = int.Parse(conn.queryCommandScalarIn("SELECT SUM(unkSuccSort) FROM characters WHERE userId = @param0",
                                                                    new string[] { userId.ToString() }));

                int totMinutes = 0;
                // Only the two minute sums are guarded. An empty result counts as 0, the same way
                // as in updateCharacterTotals.
                string r1 = conn.queryCommandScalarIn("SELECT SUM(totMinutes) FROM characters WHERE userId = @param0",
                                                                    new string[] { userId.ToString() });

                if(r1 != "")
                {
                    totMinutes += int.Parse(r1);
                }

                int unkTotalMinutes = 0;
                string r2 = conn.queryCommandScalarIn("SELECT SUM(unkTotalMinutes) FROM characters WHERE userId = @param0",
                                                                    new string[] { userId.ToString() });

                if(r2 != "")
                {
                    unkTotalMinutes += int.Parse(r2);
                }
                

                int airDest = int.Parse(conn.queryCommandScalarIn("SELECT SUM(airDest) FROM characters WHERE userId = @param0",
                                                                    new string[] { userId.ToString() }));

                int balDest = int.Parse(conn.queryCommandScalarIn("SELECT SUM(balDest) FROM characters WHERE userId = @param0",
                                                                    new string[] { userId.ToString() }));

                int vehDest = int.Parse(conn.queryCommandScalarIn("SELECT SUM(vehDest) FROM characters WHERE userId = @param0",
                                                                    new string[] { userId.ToString() }));

                int shiDest = int.Parse(conn.queryCommandScalarIn("SELECT SUM(shiDest) FROM characters WHERE userId = @param0",
                                                                    new string[] { userId.ToString() }));

                int facDest = int.Parse(conn.queryCommandScalarIn("SELECT SUM(facDest) FROM characters WHERE userId = @param0",
                                                                    new string[] { userId.ToString() }));

                int unkAirDest = int.Parse(conn.queryCommandScalarIn("SELECT SUM(unkAirDest) FROM characters WHERE userId = @param0",
                                                                    new string[] { userId.ToString() }));

                int unkBalDest = int.Parse(conn.queryCommandScalarIn("SELECT SUM(unkBalDest) FROM characters WHERE userId = @param0",
                                                                    new string[] { userId.ToString() }));

                int unkVehDest = int.Parse(conn.queryCommandScalarIn("SELECT SUM(unkVehDest) FROM characters WHERE userId = @param0",
                                                                    new string[] { userId.ToString() }));

                int unkShiDest = int.Parse(conn.queryCommandScalarIn("SELECT SUM(unkShiDest) FROM characters WHERE userId = @param0",
                                                                    new string[] { userId.ToString() }));

                int unkFacDest = int.Parse(conn.queryCommandScalarIn("SELECT SUM(unkFacDest) FROM characters WHERE userId = @param0",
                                                                    new string[] { userId.ToString() }));

                uint tonnageDest = 0;
                // TryParse leaves 0 on an empty or unparsable sum, for both tonnage values.
                uint.TryParse(conn.queryCommandScalarIn("SELECT SUM(tonnageDest) FROM characters WHERE userId = @param0",
                                                                    new string[] { userId.ToString() }), out tonnageDest);

                uint unkTonnageDest = 0;
                uint.TryParse(conn.queryCommandScalarIn("SELECT SUM(unkTonnageDest) FROM characters WHERE userId = @param0",
                                                                    new string[] { userId.ToString() }), out unkTonnageDest);

                // Nineteen values whose order must match @param0..@param18 in the UPDATE. userId
                // is last for the WHERE clause.
                string[] paramsToSend =
                {
                    totSort.ToString(),
                    totSuccSort.ToString(),
                    totMinutes.ToString(),
                    airDest.ToString(),
                    balDest.ToString(),
                    vehDest.ToString(),
                    shiDest.ToString(),
                    facDest.ToString(),
                    tonnageDest.ToString(),
                    unkTotSort.ToString(),
                    unkTotSuccSort.ToString(),
                    unkTotalMinutes.ToString(),
                    unkAirDest.ToString(),
                    unkBalDest.ToString(),
                    unkVehDest.ToString(),
                    unkShiDest.ToString(),
                    unkFacDest.ToString(),
                    unkTonnageDest.ToString(),
                    userId.ToString()
                };

                conn.nonQueryCommandIn("UPDATE users SET totSort = @param0, totSuccSort = @param1, totMinutes = @param2, airDest = @param3, balDest = @param4, vehDest = @param5, shiDest = @param6, facDest = @param7, tonnageDest = @param8, unkTotSort = @param9, unkTotSuccSort = @param10, unkTotMinutes = @param11, unkAirDest = @param12, unkBalDest = @param13, unkVehDest = @param14, unkShiDest = @param15, unkFacDest = @param16, unkTonnageDest = @param17 WHERE id = @param18;",
                                    paramsToSend);
            }
            catch
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Stores raw debrief content only when the vars row with id '3' holds "1", so that row
        /// acts as an on/off switch. Unlike sendOnline, it uses the non-In Database calls without
        /// calling open. A failing insert is swallowed. The switch query runs outside the try, so
        /// its exceptions reach the caller.
        /// </summary>
        public static void registerException(string content)
        {
            Database conn = new Database();
            if(conn.queryCommandScalar("SELECT value FROM vars WHERE id = '3'", new string[0]) == "1")
            {
                try
                {
                    conn.insertCommand("INSERT INTO dcsDebriefExceptions SET debriefContent = @param0;",
                                                                new string[] { content });
                } catch { }
            }
        }

        /// <summary>
        /// Lists the user's characters on platformId '9' with a display label. The LEFT OUTER JOIN
        /// keeps characters with no sorties (count 0). The inner JOIN drops characters whose
        /// allegianceId has no allegiance row. Grouping by character id gives one row per
        /// character.
        /// </summary>
        public static List<Character> getCharacters(int userId)
        {
            Database conn = new Database();
            var results = conn.queryCommandIn("SELECT characters.id, characters.name, allegiances.name AS allegiance, count(events.id) AS sorties, allegiances.id AS allegianceId " +
                                    "FROM characters " +
                                    "JOIN allegiances ON allegiances.id = characters.allegianceId " +
                                    "LEFT OUTER JOIN events ON events.characterID = characters.id AND events.type = 'Sortie' " +
                                    "WHERE userId = @param0 AND platformId = '9' GROUP BY characters.id",
                                    new string[] { userId.ToString()});

            var reader = new System.Data.DataTableReader(results);
            List<Character> lstCharacters = new List<Character>();

            while (reader.Read())
            {
                Character character = new Character();
                character.id = int.Parse(reader["id"].ToString());
                character.allegianceId = int.Parse(reader["allegianceId"].ToString());
                // Example: a character with 5 sorties is labelled "Name (Allegiance - 5 sorties)".
                // For allegianceId 32 the allegiance part is left out, giving "Name (5 sorties)".
                if(character.allegianceId != 32)
                {
                    character.name = reader["name"].ToString() + " (" + reader["allegiance"].ToString() + " - " + reader["sorties"].ToString() + " sorties)";
                } else
                {
                    character.name = reader["name"].ToString() + " (" + reader["sorties"].ToString() + " sorties)";
                }
                
                lstCharacters.Add(character);
            }

            return lstCharacters;
        }

        /// <summary>
        /// Returns the character's sorties newest first by timestamp. A missing or non-numeric
        /// flighttime becomes 0 through TryParse. id, aircraftId and both dates are parsed
        /// strictly, so a bad value there throws out of the method.
        /// </summary>
        public static List<Mission> getMissions(int pilotId)
        {
            Database conn = new Database();
            var results = conn.queryCommandIn("SELECT events.id, datetime, timestamp, aircraftId, flighttime, description FROM events " +
                                    "where events.type = 'Sortie' AND characterId = @param0 ORDER BY timestamp DESC ",
                                    new string[] { pilotId.ToString()});

            var reader = new System.Data.DataTableReader(results);
            List<Mission> lstMissions = new List<Mission>();

            while (reader.Read())
            {
                int flighttime = 0;
                int.TryParse(reader["flighttime"].ToString(), out flighttime);
                Mission mission = new Mission(int.Parse(reader["id"].ToString()), pilotId, int.Parse(reader["aircraftId"].ToString()),
                    DateTime.Parse(reader["datetime"].ToString()), DateTime.Parse(reader["timestamp"].ToString()),
                    flighttime, reader["description"].ToString());
                lstMissions.Add(mission);
            }

            return lstMissions;
        }

        /// <summary>
        /// Same query and labelling as getCharacters, but selects characters by squadron membership
        /// through virtualsquadronscharacters instead of by owner.
        /// </summary>
        public static List<Character> getSquadronCharacters(int squadronId)
        {
            Database conn = new Database();
            var results = conn.queryCommandIn("SELECT characters.id, characters.name, allegiances.name AS allegiance, count(events.id) AS sorties, allegiances.id AS allegianceId " +
                                    "FROM characters " +
                                    "JOIN virtualsquadronscharacters ON virtualsquadronscharacters.characterId = characters.id " +
                                    "JOIN allegiances ON allegiances.id = characters.allegianceId " +
                                    "LEFT OUTER JOIN events ON events.characterID = characters.id AND events.type = 'Sortie' " +
                                    "WHERE virtualsquadronscharacters.virtualSquadronId = @param0 AND platformId = '9' GROUP BY characters.id",
                                    new string[] { squadronId.ToString() });

            var reader = new System.Data.DataTableReader(results);
            List<Character> lstCharacters = new List<Character>();

            while (reader.Read())
            {
                Character character = new Character();
                character.id = int.Parse(reader["id"].ToString());
                character.allegianceId = int.Parse(reader["allegianceId"].ToString());
                // Same rule as getCharacters: allegianceId 32 omits the allegiance name from the
                // label.
                if (character.allegianceId != 32)
                {
                    character.name = reader["name"].ToString() + " (" + reader["allegiance"].ToString() + " - " + reader["sorties"].ToString() + " sorties)";
                }
                else
                {
                    character.name = reader["name"].ToString() + " (" + reader["sorties"].ToString() + " sorties)";
                }

                lstCharacters.Add(character);
            }

            return lstCharacters;
        }

        /// <summary>
        /// Returns only aircraft linked to platform '9' in aircraftsPlatforms, sorted by name.
        /// </summary>
        public static List<Aircraft> getAircrafts()
        {
            Database conn = new Database();
            var results = conn.queryCommandIn("SELECT aircrafts.id, aircrafts.name, aircrafts.shortName, aircrafts.DCSId FROM aircrafts " +
                                "JOIN aircraftsPlatforms ON aircrafts.id = aircraftsPlatforms.aircraftId AND aircraftsPlatforms.platformId = '9' " +
                                "ORDER BY name", new string[0]);

            var reader = new System.Data.DataTableReader(results);
            List<Aircraft> aircrafts = new List<Aircraft>();

            while (reader.Read())
            {
                Aircraft acft = new Aircraft();
                acft.id = int.Parse(reader["id"].ToString());
                // The database name column fills longName and shortName fills name. Keep this
                // mapping when adding fields.
                acft.longName = reader["name"].ToString();
                acft.name = reader["shortName"].ToString();
                acft.DCSId = reader["DCSId"].ToString();
                aircrafts.Add(acft);
            }

            return aircrafts;
        }

        /// <summary>
        /// Never returns null. An unknown id yields a new Aircraft with default field values. The
        /// ORDER BY has no effect on a lookup by id.
        /// </summary>
        public static Aircraft getAircraft(int aircraftId)
        {
            Database conn = new Database();
            var results = conn.queryCommandIn("SELECT id, name, shortName, DCSId FROM aircrafts WHERE id = @param0 " +
                                "ORDER BY name", new string[] { aircraftId.ToString()});

            var reader = new System.Data.DataTableReader(results);

            Aircraft acft = new Aircraft();
            if (reader.Read())
            {
                
                acft.id = int.Parse(reader["id"].ToString());
                acft.longName = reader["name"].ToString();
                acft.name = reader["shortName"].ToString();
                acft.DCSId = reader["DCSId"].ToString();
                
            }

            return acft;
        }

        /// <summary>
        /// Returns every allegiance sorted by name, with no platform filter.
        /// </summary>
        public static List<Allegiance> getAllegiances()
        {
            Database conn = new Database();
            var results = conn.queryCommandIn("SELECT id, name FROM allegiances " +
                                "ORDER BY name", new string[0]);

            var reader = new System.Data.DataTableReader(results);
            List<Allegiance> allegiances = new List<Allegiance>();

            while (reader.Read())
            {
                Allegiance alleg = new Allegiance();
                alleg.id = int.Parse(reader["id"].ToString());
                alleg.name = reader["name"].ToString();
                allegiances.Add(alleg);
            }

            return allegiances;
        }

        /// <summary>
        /// Turns each dcsTextsNormalizations row into a Normalization, mapping its text columns to
        /// enum values by exact, case-sensitive comparison. A value that matches none of the listed
        /// strings leaves that enum field at its default value.
        /// </summary>
        public static List<Normalization> getNormalizations()
        {
            Database conn = new Database();
            var results = conn.queryCommandIn("SELECT originalName, modifiedName, normalizationType, victoryType FROM dcsTextsNormalizations", new string[0]);

            var reader = new System.Data.DataTableReader(results);
            List<Normalization> lstNorm = new List<Normalization>();

            while (reader.Read())
            {
                Normalization norm = new Normalization();
                norm.originalName = reader["originalName"].ToString();
                norm.modifiedName = reader["modifiedName"].ToString();

                // Separate ifs rather than else-if. Only one can match, because each compares the
                // same string for equality.
                if (reader["normalizationType"].ToString() == "ends")
                {
                    norm.normalizationType = Normalization.NormalizationType.ends;
                }

                if (reader["normalizationType"].ToString() == "starts")
                {
                    norm.normalizationType = Normalization.NormalizationType.starts;
                }

                if (reader["normalizationType"].ToString() == "exact")
                {
                    norm.normalizationType = Normalization.NormalizationType.exact;
                }

                if (reader["normalizationType"].ToString() == "contains")
                {
                    norm.normalizationType = Normalization.NormalizationType.contains;
                }

                if (reader["victoryType"].ToString() == "Air")
                {
                    norm.victoryType = LogEvent.VictoryType.Air;
                }

                // 'Baloon' is the stored spelling and matches the enum member name.
                if (reader["victoryType"].ToString() == "Baloon")
                {
                    norm.victoryType = LogEvent.VictoryType.Baloon;
                }

                if (reader["victoryType"].ToString() == "Ground")
                {
                    norm.victoryType = LogEvent.VictoryType.Ground;
                }

                if (reader["victoryType"].ToString() == "Facility")
                {
                    norm.victoryType = LogEvent.VictoryType.Facility;
                }

                if (reader["victoryType"].ToString() == "Ship")
                {
                    norm.victoryType = LogEvent.VictoryType.Ship;
                }

                lstNorm.Add(norm);
            }

            return lstNorm;
        }

        /// <summary>
        /// Records a proposed rename of a vehicle text together with its victory type. A null type
        /// becomes an empty string through Nullable.ToString. Insert failures are swallowed, so
        /// callers such as sendOnline carry on regardless.
        /// </summary>
        public static void sendVictorySuggestion(string originalName, string suggestedName, LogEvent.VictoryType? type)
        {
            Database conn = new Database();
            try
            {
                conn.insertCommand("INSERT INTO dcsTextsSuggestions SET originalName = @param0, modifiedName = @param1, victoryType = @param2;",
                                                            new string[] { originalName, suggestedName, type.ToString()});
            }
            catch { }
        }

        public static void updateMissionDescription(int missionId, string newMissionDescription)
        {
            Database conn = new Database();
            try
            {
                conn.insertCommand("UPDATE events SET description = @param1 WHERE id = @param0;", new string[] { missionId.ToString(), newMissionDescription });
            }
            catch { }
        }

        /// <summary>
        /// Removes every grade row whose sortieId is the given mission id. Errors are swallowed, so
        /// the caller cannot tell whether anything was deleted.
        /// </summary>
        public static void deleteMissionLSOGrades(int missionId)
        {
            Database conn = new Database();
            try
            {
                conn.insertCommand("DELETE FROM lsogrades WHERE sortieId = @param0;", new string[] { missionId.ToString() });
            }
            catch { }
        }

        public static void addLSOGradeToMission(int characterId, int missionId, LsoGrade grade)
        {
            Database conn = new Database();
            try
            {
                conn.insertCommand("INSERT INTO lsogrades SET characterId = @param0, sortieId = @param1, grade = @param2, points = @param3, fullgrade = @param4, datetime = @param5, timestamp = @param6;", 
                    new string[] { characterId.ToString(), missionId.ToString(), grade.grade, grade.points.ToString().Replace(",", "."), grade.fullGrade, grade.datetime.ToString("yyyy-MM-dd HH:mm:ss"), grade.timestamp.ToString("yyyy-MM-dd HH:mm:ss") });
            }
            catch { }
        }
    }
}
