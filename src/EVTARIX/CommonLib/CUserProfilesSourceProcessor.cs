namespace EVTARIX.CommonLib
{
	using System;

    public sealed class CUserProfilesSourceProcessor : CSourceProcessor
	{
		/// <summary>
		///		Constructor.
		/// </summary>
		/// <param name="transformerinfo">The transformer data.</param>
		public CUserProfilesSourceProcessor( CTransformerInfo transformerinfo ):base (transformerinfo)
		{
		}
		public override void ReplaceDefines(int file_index, UserProf profile, CTextEditor editor )
		{
			int						ii;

			editor.m_DeltaLines = 0;
			ii = 0;

			// replace each define that we recognize with a new define value
			while(fSourceFileData[file_index].Defines[ii].Line != 0)
			{
				ChangeDefine(file_index, ii++, profile, editor );
			}
		}

		public override void InsertDefines(int file_index, UserProf profile, CTextEditor editor )
		{
			int i, j, k, idx;
			string temp_str;
			string cluster_name;

			// go through the defines in the defines list
			// if we come to one of the defines that will require multiple insertions based on
			// profile data such as endpoint or cluster ids, delete the old define and insert as many
			// new defines as necessary
			editor.m_DeltaLines = 0;

			for(i=0;fSourceFileData[file_index].Defines[i].Line != 0;i++)
			{
				if(fSourceFileData[file_index].Defines[i].OldName == "GENERICAPP_ENDPOINT_X")
				{
					idx = fSourceFileData[file_index].Defines[i].Line;
					idx += editor.m_DeltaLines;
					editor.Delete(idx);

					k=1;
					// insert a new define for each endpoint
					foreach(byte a in profile.SimpleDescription.EndpointID)
					{
						fSourceFileData[file_index].Defines[i].NewName = "GENERICAPP_ENDPOINT_" + (k++).ToString();
						fSourceFileData[file_index].Defines[i].NewValue = a.ToString();
						temp_str =  CreateDefine(fSourceFileData[file_index].Defines[i]);
						editor.Paste(idx++, temp_str, false);
					}
				}
				else if(fSourceFileData[file_index].Defines[i].OldName == "GENERICAPP_CLUSTERIDX")
				{
					idx = fSourceFileData[file_index].Defines[i].Line;
					idx += editor.m_DeltaLines;
					editor.Delete(idx);

					// insert a new define for each cluster
					for( j=0; j<profile.Clusters.Count; j++)
					{
						fSourceFileData[file_index].Defines[i].NewName = "GENERICAPP_" +
							profile.Clusters[j].Name.ToUpper() + "_CLUSTER_ID";

						fSourceFileData[file_index].Defines[i].NewValue = profile.Clusters[j].ID.ToString();

						temp_str =  CreateDefine(fSourceFileData[file_index].Defines[i]);
						editor.Paste(idx++, temp_str, false);
					}
				}
				else if(fSourceFileData[file_index].Defines[i].OldName == "GENERICAPP_CLUSTERIDX_ATTRIBX")
				{
					idx = fSourceFileData[file_index].Defines[i].Line;
					idx += editor.m_DeltaLines;
					editor.Delete(idx);

					// insert a new define for each cluster
					for( j=0; j<profile.Clusters.Count; j++)
					{
						cluster_name = profile.Clusters[j].Name.ToUpper();

						// now add one for each attribute
						for(k=0; k< profile.Clusters[j].Attributes.Count ; k++)
						{
							fSourceFileData[file_index].Defines[i].NewName = "GENERICAPP_" +
								cluster_name + "_" +
								profile.Clusters[j].Attributes[k].Name.ToUpper() +
								"_ATTRIB_ID";

							fSourceFileData[file_index].Defines[i].NewValue =
								profile.Clusters[j].Attributes[k].ID.ToString();

							temp_str =  CreateDefine(fSourceFileData[file_index].Defines[i]);
							editor.Paste(idx++, temp_str, false);
						}
					}
				}

			}
		}

		public override void ReplaceCode(int file_index, UserProf profile, CTextEditor editor )
		{
			int					idx;

			int numIn = 0;
			int numOut = 0;

			editor.m_DeltaLines = 0;
	
			string telink_typestring = "";

			for(idx=0;fSourceFileData[file_index].Code[idx].Line != 0;idx++)
			{
				string temp_str = "";
				string cluster_copy_in = "";
				string cluster_copy_out = "";
				string str_to_paste = "";
				string attribute = "";
				string def_attrib_str = "";
				string attrib_def_copy = "";
				int end;
				int start_def_attrib;
				int end_def_attrib;

				string block = fSourceFileData[file_index].Code[idx].Name;
				string fmt = fSourceFileData[file_index].Code[idx].Block;
				int line = fSourceFileData[file_index].Code[idx].Line; // the start line of the block
				switch (block)
				{
					case "CODEBLOCK_A1":  // called once in exapp_Init

						numIn = 0;
						end = 4; // number of lines that will need to be removed below

						if(profile.Clusters.Count == 0)
							break; // no clusters to process

						cluster_copy_in = "";
						cluster_copy_out = "";

						// for some clusters copy the entire block of code except a chunk
						// for the specific cluster type (i.e input or output)
						foreach(Cluster cluster in profile.Clusters)
						{
							if(cluster.TransType == eTransType.IN)
							{
								cluster_copy_in = cluster_copy_in + "  GENERICAPP_" + cluster.Name.ToUpper() + "_CLUSTER_ID,\r\n";
								numIn++;
							}
						}

						if(numIn > 0)
						{
							cluster_copy_in = cluster_copy_in.TrimEnd((",\r\n").ToCharArray());
							cluster_copy_in = cluster_copy_in + "\r\n";
							fmt = fmt.Replace("  GENERICAPP_CLUSTERID_IN\r\n",cluster_copy_in);

							// delete the entire block and re-insert with modified ID
							// also include the comment header
							editor.Delete(line+1, end+1);
							editor.Paste(line+1,fmt,true);

						} else // no definition exists, delete the whole function
						{
							editor.Delete(line+2, end); // delete def to close bracket
						}
						break;
					case "CODEBLOCK_A2": // called once in exapp_Init

						numOut = 0;
						end = 4; // number of lines that will need to be removed

						line += editor.m_DeltaLines;

						if(profile.Clusters.Count == 0)
							break; // no clusters to process

						cluster_copy_in = "";
						cluster_copy_out = "";

						// for some clusters copy the entire block of code except a chunk
						// for the specific cluster type (i.e input or output)
						foreach(Cluster cluster in profile.Clusters)
						{
							if(cluster.TransType == eTransType.OUT)
							{
								cluster_copy_out = cluster_copy_out + "  GENERICAPP_" + cluster.Name.ToUpper() + "_CLUSTER_ID,\r\n";
								numOut++;
							}
						}

						if(numOut >0)
						{
							cluster_copy_out = cluster_copy_out.TrimEnd((",\r\n").ToCharArray());
							cluster_copy_out = cluster_copy_out + "\r\n";
							fmt = fmt.Replace("  GENERICAPP_CLUSTERID_OUT\r\n", cluster_copy_out);

							// delete the entire block and re-insert with modified ID
							// also include the comment header
							editor.Delete(line+1, end+1);
							editor.Paste(line+1,fmt,true);

						} else // there no clusters of type out, delete function
						{
							editor.Delete(line+2, end); // delete def to close bracket
						}
						break;
					case "CODEBLOCK_A3": // called once in exapp_ProcessMsgCmd

						end = 1;
						line += editor.m_DeltaLines;
						editor.Delete(line+1,end+1);
						
						if(profile.Clusters.Count == 0)
							break; // no clusters to process

						temp_str = ""; // buffer to hold the string to replace
						foreach(Cluster cluster in profile.Clusters)
						{
							if(cluster.TransType == eTransType.OUT &&
								cluster.ServiceType == ((eServiceType)eServiceType.MESSAGE).ToString())
							{
								temp_str += fmt.Replace("GenericApp_SendMessage_ClusterX",
									("GenericApp_SendMessage_" + cluster.Name));
								// insert the message
								editor.Paste(line+1,temp_str, true);
							}
							temp_str = ""; // must clear buffer between loop iterations
						}
						break;
					case "CODEBLOCK_A4": // called once in exapp_ProcessCmdRsp

						end = 1;
						line += editor.m_DeltaLines;
						editor.Delete(line+1,end+1);
						
						if(profile.Clusters.Count == 0)
							break; // no clusters to process

						temp_str = ""; // buffer to hold the string to replace
						foreach(Cluster cluster in profile.Clusters)
						{
							if(cluster.TransType == eTransType.OUT &&
								cluster.ServiceType == ((eServiceType)eServiceType.KVP).ToString())
							{
								foreach(Attribute attrib in cluster.Attributes)
								{
									temp_str += fmt.Replace("GenericApp_SendKVP_ClusterX_AttribX",
										("GenericApp_SendKVP_" + cluster.Name + "_" + attrib.Name));
									// insert the code
									editor.Paste(line+1,temp_str, true);

									// Need to clear buffer
									temp_str = "";
								}
							}
						}
						
						break;
					case "CODEBLOCK_B": //called in exapp_ProcessKVP_CMD_RSP

						end = 4;
						line += editor.m_DeltaLines;
						editor.Delete(line+1,end+1);
						
						if(profile.Clusters.Count == 0)
							break; // no clusters to process

						temp_str = ""; // buffer to hold the string to replace
						foreach(Cluster cluster in profile.Clusters)
						{
							if(cluster.TransType == eTransType.OUT &&
								cluster.ServiceType == ((eServiceType)eServiceType.MESSAGE).ToString())
							{
								temp_str += fmt.Replace("GenericApp_SendMessage_ClusterX",
									("GenericApp_SendMessage_" + cluster.Name));
								// insert the message
								editor.Paste(line+1,temp_str, true);
							}

							// Need to clear buffer
							temp_str = "";
						}

						break;
					case "CODEBLOCK_C": // called in exapp_ProcessKVP_CMD_RSP

						end = 4;
						line += editor.m_DeltaLines;
						editor.Delete(line+1,end+1);
						
						if(profile.Clusters.Count == 0)
							break; // no clusters to process

						foreach(Cluster cluster in profile.Clusters)
						{
							attribute = "";
							temp_str = ""; // buffer to hold the string to replace
							if(cluster.TransType == eTransType.OUT &&
								cluster.ServiceType == ((eServiceType)eServiceType.KVP).ToString())
							{
								foreach(Attribute attrib in cluster.Attributes)
								{
									attribute = fmt.Replace("GenericApp_SendKVP_ClusterX_AttribX",
										("GenericApp_SendKVP_" + cluster.Name + "_" + attrib.Name));
									temp_str = temp_str + attribute;
								}
								
								// insert the attributes
								editor.Paste(line+1,temp_str, true);
							}
						}

						break;
					case "CODEBLOCK_D": // called in exapp_CbSrvc_ProcessMSG

						end = 1;
						line += editor.m_DeltaLines;
						editor.Delete(line+1,end+1);
						if(profile.Clusters.Count == 0)
							break; // no clusters to process

						temp_str = ""; // buffer to hold the string to replace
						foreach(Cluster cluster in profile.Clusters)
						{
							if(cluster.TransType == eTransType.IN &&
								cluster.ServiceType == ((eServiceType)eServiceType.KVP).ToString())
							{
								foreach(Attribute attrib in cluster.Attributes)
								{	
									
									attribute = fmt;

									// get datatype for switch below
									switch (attrib.DataType)
									{
										case "NO_DATA":
											telink_typestring = "0";
											break;
										case "UINT8":
											telink_typestring = "uint8";
											break;
										case "INT8":
											telink_typestring = "int8";
											break;
										case "UINT16":
											telink_typestring = "uint16";
											break;
										case "INT16":
											telink_typestring = "int16";
											break;
										case "SEMIPREC":
											telink_typestring = "afSemiPrecision_t";
											break;
										case "ABS_TIME":
											telink_typestring = "uint32";
											break;
										case "REL_TIME":
											telink_typestring = "uint32";
											break;
										case "CHAR_STR":
											telink_typestring = "byte *";
											break;
										case "OCTET_STR":
											telink_typestring = "byte *";
											break;
										default:
											telink_typestring = "0";
											break;

									}// switch

									if(attrib.DataType == "NO_DATA")
									{
										continue;
									}
									else
									{
										attribute = attribute.Replace("type_x",
											telink_typestring);
										attribute = attribute.Replace("rxData_x",
											("rxData_" + cluster.Name.ToUpper() + "_" +
											attrib.Name.ToUpper()));
										str_to_paste = str_to_paste + attribute;
									}
								}// for each attribute
								
								// insert the code
								editor.Paste(line+1,str_to_paste, true);
							} // if cluster is in and type KVP

							// clear buffer before next cluster
							str_to_paste = "";

						}// for each cluster
						
						break;
					case "CODEBLOCK_E": // called in exapp_CbSrvc_ProcessMSG

						end = 19;
						line += editor.m_DeltaLines;
						editor.Delete(line+1,end+1);

						if(profile.Clusters.Count == 0)
							break; // no clusters to process

						foreach(Cluster cluster in profile.Clusters)
						{
							if(cluster.TransType == eTransType.IN &&
								cluster.ServiceType == ((eServiceType)eServiceType.KVP).ToString())
							{
								temp_str = fmt;
								def_attrib_str = "";
								attrib_def_copy = "";
								attribute = "";

								// cut out the inner block that is repeated for each attribute
								start_def_attrib = temp_str.IndexOf("///INNERBLOCK_START_E");
								end_def_attrib = temp_str.IndexOf("///INNERBLOCK_END_E");
								attrib_def_copy = temp_str.Substring(start_def_attrib, end_def_attrib - start_def_attrib);

								foreach(Attribute attrib in cluster.Attributes)
								{
									attribute = attrib_def_copy;
									attribute = attribute.Replace("GENERICAPP_CLUSTERID_ATTRIBX",
										"GENERICAPP_" + cluster.Name.ToUpper() + "_" +
										attrib.Name.ToUpper() + "_ATTRIB_ID");
									attribute = attribute.Replace("DATATYPE_X",
										"DATATYPE_" + attrib.DataType.ToUpper());
									def_attrib_str = def_attrib_str + "\r\n" + attribute;

									switch (attrib.DataType)
									{
										case "NO_DATA":
											telink_typestring = "DATATYPE_NO_DATA";
											break;
										case "UINT8":
											telink_typestring = "DATATYPE_UINT8";
											break;
										case "INT8":
											telink_typestring = "DATATYPE_INT8";
											break;
										case "UINT16":
											telink_typestring = "DATATYPE_UINT16";
											break;
										case "INT16":
											telink_typestring = "DATATYPE_INT16";
											break;
										case "SEMIPREC":
											telink_typestring = "DATATYPE_SEMIPREC";
											break;
										case "ABS_TIME":
											telink_typestring = "DATATYPE_ABS_TIME";
											break;
										case "REL_TIME":
											telink_typestring = "DATATYPE_REL_TIME";
											break;
										case "CHAR_STR":
											telink_typestring = "DATATYPE_CHAR_STR";
											break;
										case "OCTET_STR":
											telink_typestring = "DATATYPE_OCTET_STR";
											break;
										default:
											telink_typestring = "DATATYPE_NO_DATA";
											break;
									}

									if(attrib.DataType == "NO_DATA")
									{
										def_attrib_str = def_attrib_str.Replace("sizeof(type_x)", telink_typestring);
										def_attrib_str = def_attrib_str.Replace("&rxData_x", "NULL");
									}
									else
									{
										def_attrib_str = def_attrib_str.Replace("type_x", telink_typestring);
									}

									def_attrib_str = def_attrib_str.Replace("rxData_x",
										("rxData_" + cluster.Name.ToUpper() + "_" +
										attrib.Name.ToUpper()));
								} // for each attribute

								// put the expanded inner block back and set the cluster id
								temp_str = temp_str.Replace(attrib_def_copy, def_attrib_str);
								temp_str = temp_str.Replace("GENERICAPP_CLUSTERID_IN",
									("GENERICAPP_" + cluster.Name.ToUpper()) + "_CLUSTER_ID");

								// insert the code
								editor.Paste(line+2, temp_str, true);

								temp_str = ""; // need to clear in between loop iter
							} // if cluster is in and type KVP
						} // for each cluster

						break;
					case "CODEBLOCK_F": // called in exapp_CbSrvc_ProcessMSG

						end = 9;
						line += editor.m_DeltaLines;
						editor.Delete(line+1,end+1);
						
						if(profile.Clusters.Count == 0)
							break; // no clusters to process

						temp_str = ""; // buffer to hold the string to replace
						str_to_paste ="";
						foreach(Cluster cluster in profile.Clusters)
						{
							if(cluster.TransType == eTransType.IN)
							{
								if(cluster.ServiceType == ((eServiceType)eServiceType.MESSAGE).ToString())
								{
									temp_str = fmt.Replace("GENERICAPP_CLUSTERID_IN",
										("GENERICAPP_" +
										cluster.Name.ToUpper())+ "_CLUSTER_ID");

									// create the code chunk to be copied (string)
									str_to_paste = str_to_paste + "\r\n\r\n" + temp_str;
								}

								// insert the code
								editor.Paste(line+1,str_to_paste, true);

								str_to_paste = ""; // need to clear buffer between loop iter
							}
						}

						break;
					case "CODEBLOCK_G": // called in ProcessOutgoingMsg

						end = 27;
						line += editor.m_DeltaLines;
						editor.Delete(line+1,end+1);

						if(profile.Clusters.Count == 0)
							break; // no clusters to process

						temp_str = ""; // buffer to hold the string to replace
						str_to_paste ="";
						foreach(Cluster cluster in profile.Clusters)
						{
							if(cluster.TransType == eTransType.OUT &&
								cluster.ServiceType == ((eServiceType)eServiceType.MESSAGE).ToString())
							{
								temp_str = fmt.Replace("GenericApp_SendMessage_ClusterX",
									("GenericApp_SendMessage_" + cluster.Name));

								temp_str = temp_str.Replace("GENERICAPP_CLUSTERID_OUT",
									("GENERICAPP_" + cluster.Name.ToUpper()) + "_CLUSTER_ID");
								
								// insert the code
								editor.Paste(line+1,temp_str, true);

								temp_str=""; // need to clear in between loop iter
							}
						}
						break;
					case "CODEBLOCK_H": // called in ProcessOutgoingMsg

						end = 24;
						line += editor.m_DeltaLines;
						editor.Delete(line+1,end+1);
						
						if(profile.Clusters.Count == 0)
							break; // no clusters to process

						// for each cluster
						temp_str = ""; // buffer to hold the string to replace
						attrib_def_copy ="";
						foreach(Cluster cluster in profile.Clusters)
						{
							if(cluster.TransType == eTransType.OUT && 
								cluster.ServiceType == ((eServiceType)eServiceType.KVP).ToString())
							{
								// get the outgoing destination string
								attribute = fmt.Replace("GENERICAPP_CLUSTERID_OUT",
									("GENERICAPP_" + cluster.Name.ToUpper()) + "_CLUSTER_ID");

								foreach(Attribute attrib in cluster.Attributes)
								{

									// start by copying the common text
									def_attrib_str = "";
									def_attrib_str = attribute.Replace("GenericApp_SendKVP_ClusterX_AttribX",
										("GenericApp_SendKVP_" + cluster.Name + "_" + attrib.Name));

									
									switch (attrib.DataType)
									{
										case "NO_DATA":
											telink_typestring = "DATATYPE_NO_DATA";
											break;
										case "UINT8":
											telink_typestring = "DATATYPE_UINT8";
											break;
										case "INT8":
											telink_typestring = "DATATYPE_INT8";
											break;
										case "UINT16":
											telink_typestring = "DATATYPE_UINT16";
											break;
										case "INT16":
											telink_typestring = "DATATYPE_INT16";
											break;
										case "SEMIPREC":
											telink_typestring = "DATATYPE_SEMIPREC";
											break;
										case "ABS_TIME":
											telink_typestring = "DATATYPE_ABS_TIME";
											break;
										case "REL_TIME":
											telink_typestring = "DATATYPE_REL_TIME";
											break;
										case "CHAR_STR":
											telink_typestring = "DATATYPE_CHAR_STR";
											break;
										case "OCTET_STR":
											telink_typestring = "DATATYPE_OCTET_STR";
											break;
										default:
											telink_typestring = "DATATYPE_NO_DATA";
											break;
									}

									// clean up the attribute definition
									def_attrib_str = def_attrib_str.Replace("DATATYPE_X", telink_typestring);

									temp_str = def_attrib_str.Replace("GENERICAPP_CLUSTERID_ATTRIBX",
										("GENERICAPP_" + cluster.Name.ToUpper()) + "_" +
										attrib.Name.ToUpper() + "_ATTRIB_ID" );
									
									// Finally, add to the string.
									editor.Paste(line+1, temp_str, true);
								} // for each attribute
							} // if cluster is out and type KVP
						} // for each cluster

						break;
					case "CODEBLOCK_MULTI_A1": // number of endpoints

						end = 1;
						line += editor.m_DeltaLines;
						editor.Delete(line+1,end+1);
						
						// replace the X with the number of endpoints in a device
						fmt = fmt.Replace("X", profile.SimpleDescription.NumEndpoints.ToString());

						// insert into the text
						editor.Paste(line+1, fmt, true);

						break;
					case "CODEBLOCK_MULTI_A2": // called in ZDApp_RegisterCBInit

						end = 11;
						line += editor.m_DeltaLines;
						editor.Delete(line+1,end+1);
						attribute=""; // temp string
						numIn = 0; // use to determine whether to copy the inclusters stuff
						numOut = 0; // same for out
						int j = 1;
						foreach(byte ep in profile.SimpleDescription.EndpointID)
						{
							
							// copy the block for this endpoint
							attribute = attribute + fmt.Replace("GENERICAPP_ENDPOINT_X",
								("GENERICAPP_ENDPOINT_" + j.ToString())) + "\r\n";


							// check if we have any input or output clusters
							foreach(Cluster cluster in profile.Clusters)
							{
								if(cluster.TransType == eTransType.OUT)
								{
									numOut++;
								}
								else
								{
									numIn++;
								}
							}

							// Some clusters don't actually have clusters
							// We must initialize them to NULL
							if(numOut == 0)
							{
								// must get rid of an extra space for the replacement word to fit
								attribute = attribute.Replace("(byte*)GenericApp_OutClusterList",
									"NULL                               ");
							}

							if(numIn == 0)
							{
								// again, a little splicing together i.e delete extra space
								attribute = attribute.Replace("(byte*)GenericApp_InClusterList",
									"NULL                              ");
							}

							j = j+1;
						} // for each endpoint

						// paste into the file
						editor.Paste(line+1, attribute, true);

						break;
					case "CODEBLOCK_MULTI_A3": // called once, in init function

						end = 6;
						line += editor.m_DeltaLines;
						editor.Delete(line+1,end+1);
						attribute=""; // temp string
						temp_str=""; // another buffer
						
						j=1;
						// go for each endpoint
						foreach(byte ep in profile.SimpleDescription.EndpointID)
						{
							temp_str = fmt.Replace("GENERICAPP_ENDPOINT", "GENERICAPP_ENDPOINT_" + j.ToString());
							temp_str = temp_str.Replace("GENERICAPP_EP_INDEX", (j-1).ToString()) + "\r\n";
							attribute = attribute + temp_str; // concatenate them all
							j = j+1;
							
						} // for each endpoint

						// insert into the file
						editor.Paste(line+1, attribute, true);

						break;

				} // end switch
			} // for each code block in the source code list
		}

		public override void InsertCode(int file_index, UserProf profile, CTextEditor editor)
		{
			editor.m_DeltaLines = 0;

			// go through the defines in the code list

			for(int i=0;fSourceFileData[file_index].Code[i].Line != 0;i++)
			{
				string block = fSourceFileData[file_index].Code[i].Name;
				switch (block)
				{
					case "CODEBLOCK_OSAL_A": // none right now
						break;
				}
			}
		}

		/// <summary>
		///		Gets a new define to change in the .c file.
		/// </summary>
		/// <param name="define_index">Index into the define structure</param>
		/// <param name="profile">Device information</param>
		private void ChangeDefine(int file_index, int define_index, UserProf profile, CTextEditor editor )
		{
			editor.m_DeltaLines = 0;


			// find out how many input and output clusters there are
			int num_in=0;
			int num_out=0;
			GetNumClusters(profile, ref num_in, ref num_out);

			fSourceFileData[file_index].Defines[define_index].NewName = fSourceFileData[file_index].Defines[define_index].OldName;

			// get the data from the profile for each define available
			if(fSourceFileData[file_index].Defines[define_index].OldName.IndexOf("DEVICEID") != -1)
			{
				fSourceFileData[file_index].Defines[define_index].NewValue = profile.SimpleDescription.DeviceID.ToString();
			}
			else if (fSourceFileData[file_index].Defines[define_index].OldName.IndexOf("DEVICE_VERSION") != -1)
			{
				fSourceFileData[file_index].Defines[define_index].NewValue = profile.SimpleDescription.DeviceVersion.ToString();
			}
			else if (fSourceFileData[file_index].Defines[define_index].OldName.IndexOf("ENDPOINT") != -1)
			{
				fSourceFileData[file_index].Defines[define_index].NewValue = profile.SimpleDescription.EndpointID[0].ToString();						
			}
			else if (fSourceFileData[file_index].Defines[define_index].OldName.IndexOf("PROFID") != -1)
			{
				fSourceFileData[file_index].Defines[define_index].NewValue = profile.SimpleDescription.ProfileID.ToString();
			}
			else if (fSourceFileData[file_index].Defines[define_index].OldName.IndexOf("MAX_IN_CLUSTERS") != -1)
			{
				fSourceFileData[file_index].Defines[define_index].NewValue = num_in.ToString();
			}
			else if (fSourceFileData[file_index].Defines[define_index].OldName.IndexOf("MAX_OUT_CLUSTERS") != -1)
			{
				fSourceFileData[file_index].Defines[define_index].NewValue = num_out.ToString();
			}
			
			// delete the line
			int idx = fSourceFileData[file_index].Defines[define_index].Line;
			idx += editor.m_DeltaLines;
			editor.Delete(idx);

			// create text to paste with modified data
			string temp_str = CreateDefine(fSourceFileData[file_index].Defines[define_index]);

			// paste with an endline character at the end, not in the buffer
			editor.Paste(idx,temp_str,false);

		}

		/// <summary>
		///		Gets input and output clusters from the profile.
		/// </summary>
        
		public void GetNumClusters(UserProf profile, ref int NumIn, ref int NumOut)
		{
			// now add the input and output clusters together to find out how many there are
			foreach(Cluster clr in profile.Clusters)
			{
				if(clr.TransType == eTransType.IN)
				{
					NumIn = NumIn + 1;
				}
				else if(clr.TransType == eTransType.OUT)
				{
					NumOut = NumOut + 1;
				}
			} // end for
		}// end GetNumClusters
	} // end class
}
