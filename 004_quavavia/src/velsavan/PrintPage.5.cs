namespace quavavia.velsavan
{
	using System;
	using System.Drawing;
	
	using sellaro.drawing;
	using sellaro.graph;


	using sellaro.webcd;
	using sellaro.data;
	using sellaro.units;
	using sellaro.linearmotor;
	using sellaro.common;
	using sellaro.systemsizing;
	using sellaro.motionprofile;
	using sellaro.controllers;
	using sellaro.hardware.motors;
	using quavavia.motionProfile;
	using sellaro.sizing;
	using sellaro.pdf;


	public partial class PrintPage : ResultsPage
	{
		private void doAutoCamProfile()
		{
			
			string strHTML				= "";

			strHTML += "<table id = \"table1\" cellspacing = '0' cellpadding = '1' border = \"1\" width= \"95%\" align=\"center\" bordercolor = '#CCCCCC'>\n";
			strHTML += "<tbody>\n";
			strHTML += "<tr bordercolor='#999999' bgcolor='#CCCCCC'> \n";
			strHTML += "<td class='printTableHead'>S.No.</td>\n";
			strHTML += "<td class='printTableHead'>Cam Type</td>\n";
			strHTML += "<td class='printTableHead'>Start Ratio(" + m_strRatioUnitName + ")</td>\n";
			strHTML += "<td class='printTableHead'>Peak Ratio(" + m_strRatioUnitName + ")</td>\n";
			strHTML += "<td class='printTableHead'>Slave Distance(" + m_strSlaveDistanceUnitName + ")</td>\n";
			strHTML += "<td class='printTableHead'>Cam Master Distance (" + m_strCamMasterDistanceUnitName + ")</td>\n";
			strHTML += "<td class='printTableHead'>Cycle Master Distance (" + m_strCycleMasterDistanceUnitName + ")</td>\n";
			strHTML += "<td class='printTableHead'>Cum. Master Distance (" + m_strCamMasterDistanceUnitName + ")</td>\n";

			cmpGraphImage objGraphImage = new cmpGraphImage(1, 600, 250);

			Color objColor = System.Drawing.Color.Black;

			objGraphImage.setPlotColor(1, ref objColor);

			objGraphImage.setXTitle("Master Distance");
			objGraphImage.setYTitle("Ratio");

			objGraphImage.setXUnit(m_strCamMasterDistanceUnitName);
			objGraphImage.setYUnit(m_strRatioUnitName);
			objGraphImage.setGraphTitle("Ratio - Master Distance Graph");

			strHTML += "</tr> \n";
			int nCount = 0;
			int nSegNo = 0;
			int nCamNo = 0;

			MotionGroup objGroup = null;
			float fStartRatio = 0;
			float fEndRatio = 0;
			float fTotSlaveDist = 0;
			float fCamMasterDist = 0;
			float fCycleMasterDist = 0;
			float fEndRatioModified = 0;
			float fRatioCamMasterDist = 0;
			// This reads the master velocity before the null check below, so a null group
			// collection throws here, outside the try block, and that else branch is never
			// reached.
			float fProfileSpeed = objProfilePage.m_objGroupCollection.MasterVel_SI;
			int nMotionSegmentCount = 1;
			bool binTB = false;
			GraphData objGraphData = new GraphData();
			string strFilePath = null;


			try
			{	
				if (objProfilePage.m_objGroupCollection != null)
				{
					nCount = objProfilePage.m_objGroupCollection.GroupCount;
					

					for (int loop = 0; loop < nCount; ++loop)
					{
						binTB = false;
						m_objIndexing = null;
						m_objSegment = null;

						// Groups are numbered from 1, so the zero-based loop index is shifted by
						// one. The same applies to getSegment below.
						objGroup = objProfilePage.m_objGroupCollection.getGroup(loop + 1); 
						// Every group is cast to AutomaticCam, so a group of any other kind throws
						// and leaves the table incomplete, followed by "error".
						m_objAutoCam = (AutomaticCam) objGroup.objGroupPointer;
  
						
						nSegNo = m_objAutoCam.TotalSegmentsCount;
						nMotionSegmentCount = nSegNo;

						

						nCamNo += 1;

						string strCamShape , cCamType, strCamTB ;
						strCamShape = cCamType = strCamTB = "";
						strCamShape = m_objAutoCam.getParameter("CAM_SHAPE").StringValue;
						cCamType = m_objAutoCam.getParameter("CAM_TYPE").StringValue;
						
						// Codes other than the ones handled here pass through unchanged and are
						// printed as the raw code.
						if (cCamType.Equals("0"))
							cCamType = "Cont-";
						else if (cCamType.Equals("1"))
							cCamType = "Recip-";

						if (strCamShape.Equals("0"))
							strCamShape = "Triangular";
						else if (strCamShape.Equals("1"))
							strCamShape = "Sinusoidal";
						else if (strCamShape.Equals("2"))
							strCamShape = "Mod-Trap";
						else if (strCamShape.Equals("3"))
							strCamShape = "Mod-Sine";
						else if (strCamShape.Equals("4"))
							strCamShape = "Trap";

						strCamTB = cCamType + strCamShape;


						fStartRatio = m_objAutoCam.getValue("START_RATIO");
						fEndRatio = m_objAutoCam.getValue("END_RATIO");
						fTotSlaveDist = m_objAutoCam.getValue("TOT_SLAVE_DISTANCE");
						fCamMasterDist = m_objAutoCam.getValue("CAM_MASTER_DISTANCE");
						fCycleMasterDist = m_objAutoCam.getValue("CYCLE_MASTER_DISTANCE");

						strHTML += "<tr> \n";
						strHTML += "<td class='printNormal'>" + nCamNo + "</td>\n";
						strHTML += "<td class='printNormal'>" + strCamTB + "</td>\n";
						strHTML += "<td class='printNormal'>" + GetFormattedString(fStartRatio, 0) + "</td>\n";
						strHTML += "<td class='printNormal'>" + GetFormattedString(fEndRatio, 0) + "</td>\n";
						strHTML += "<td class='printNormal'>" + GetFormattedString(fTotSlaveDist, 0) + "</td>\n";
						strHTML += "<td class='printNormal'>" + GetFormattedString(fCamMasterDist, 0) + "</td>\n";
						strHTML += "<td class='printNormal'>" + GetFormattedString(fCycleMasterDist, 0) + "</td>\n";
						// The cumulative column prints the cam's own master distance and not the
						// running total kept for the graph.
						strHTML += "<td class='printNormal'>" + GetFormattedString(fCamMasterDist, 0) + "</td>\n";
						strHTML += "</tr> \n";

						// The graph data starts at master distance 0 with the start ratio. It is
						// created once before the group loop, so this start point is added again
						// for every cam and the line returns to x = 0 at each new cam.
						objGraphData.makeStringFromPoints(true, 0, fStartRatio);
						for (int loop1 = 0; loop1 < nMotionSegmentCount; ++loop1)
						{

							// A segment that is not of the cast type makes the cast throw an
							// InvalidCastException, which also ends in the catch below.
							MotionSegment objMotionSegment = null;

							if (m_objPreferences.getParameter("APPLICATION_TYPE").StringValue.Equals("ROTARY"))
							{ 
								RotarySegment m_objMotionSegment = (RotarySegment) m_objAutoCam.getSegment(loop1 + 1);

								objMotionSegment = m_objMotionSegment;
							}
							else if (m_objPreferences.getParameter("APPLICATION_TYPE").StringValue.Equals("LINEAR"))
							{

								LinearSegment m_objMotionSegment = (LinearSegment) m_objAutoCam.getSegment(loop1 + 1);

								objMotionSegment = m_objMotionSegment;
							}

						    // The segment stays null when APPLICATION_TYPE is neither ROTARY nor
						    // LINEAR. Then this call throws, and the catch below appends "error"
						    // to the table.
						    float fInitialVel  = objMotionSegment.getSIValue("INITIAL_VELOCITY");
							float fFinalVel    = objMotionSegment.getSIValue("FINAL_VELOCITY");
							float fAcc         = objMotionSegment.getSIValue("ACCELERATION");
							float fDisplacement= objMotionSegment.getSIValue("DISPLACEMENT");
							float fTime        = objMotionSegment.getSIValue("TIME");
							
							UnitConverter objConv = new UnitConverter();

						
							
							if (m_objPreferences.getParameter("APPLICATION_TYPE").StringValue.Equals("ROTARY"))
							{

								// The plotted ratio is the segment's final slave velocity divided
								// by the master speed, converted from SI into the unit chosen for
								// END_RATIO. For example, a final velocity of 3 with a master
								// speed of 2 gives an SI ratio of 1.5. A zero master speed makes
								// this division yield infinity or NaN rather than throw, since
								// both operands are float.
								fEndRatioModified = (float) objConv.ConvertFromSI((fFinalVel / fProfileSpeed),RATIOENTITYID_ROTARY , m_objAutoCam.getUnitID("END_RATIO"));
							}
							else if (m_objPreferences.getParameter("APPLICATION_TYPE").StringValue.Equals("LINEAR"))
							{

								fEndRatioModified = (float)objConv.ConvertFromSI((fFinalVel / fProfileSpeed),RATIOENTITYID_LINEAR , m_objAutoCam.getUnitID("END_RATIO"));
							}


							

							// Each segment adds its time multiplied by the master speed to a
							// running master distance, so the graph's x values accumulate across
							// every segment of every cam rather than restarting per cam. For
							// example, segments of 0.5 s and 0.25 s at 2 units/s give x points at
							// 1 and then 1.5, in SI before the unit conversion.
							fRatioCamMasterDist += (float) objConv.ConvertFromSI(fTime * fProfileSpeed, 1  , m_objAutoCam.getUnitID("CAM_MASTER_DISTANCE"));

							objGraphData.makeStringFromPoints(true, fRatioCamMasterDist, fEndRatioModified);
						}

					} // ends for loop (nCount representing each Group)

					objGraphImage.addPointParameters(1, objGraphData.GetPointString());
					strFilePath = "profileGraph_print.gif";
				
					// The image file name depends on the output template, so separate PDF and Word
					// files are written. Any other template keeps the PDF file name.
					if (TemplatePage == (int)FILETYPE.PDF1)
							strFilePath = "profileGraph_print.gif";
					else if (TemplatePage == (int)FILETYPE.DOC1)
							strFilePath = "profileGraph_word.gif";

					// FileMode.Create overwrites an existing image of the same name. The stream is
					// only ever handed to generateGif in the shown code.
					objGraphImage.generateGif(new System.IO.FileStream(PresentationPath +
							"\\SystemSizing\\images\\" +
							strFilePath,
							System.IO.FileMode.Create));


					objGraphImage = null;

				}
				else
				{
					strHTML += "error";
				}
			}
			catch(Exception eReport)
			{
				strHTML += "error";
			}
			strHTML += "</tbody>";
			strHTML += "</table>";
			strHTML += "<br>";
			strHTML += "<center> \n";
			// The image tag is written even when the try block failed. If the failure happened
			// before the file name was assigned, strFilePath is still null and the src ends in
			// "images/".
			strHTML += "<img src='images/" + strFilePath + "' border='1'>";

			strHTML += "</center> \n";
			out_Renamed.println(strHTML);
		}

		/// <summary>
		/// A SIMPLE entry type always prints as a user gearbox, whatever the reducer type. An
		/// unknown reducer type prints no rows.
		/// </summary>
		private void doReducer(MechanicalComponent m_omechcomp , string strReducer, string strReducerEntryType)
		{
			//Choose Reducer 
			if ("USERGEARBOX".Equals(strReducer) ||  "SIMPLE".Equals(strReducerEntryType))
			{
				 doUserDefinedGearBox(m_omechcomp);
			}
			else if ("SPURGEAR".Equals(strReducer))
			{
				 doSpurGear(m_omechcomp);
			}
			else if ("CHAINSPROCKET".Equals(strReducer))
			{
				doChainSprocket(m_omechcomp);
			}
			else if ("BELTPULLEY".Equals(strReducer))
			{
				doBeltPulley(m_omechcomp);
			}
		}

		/// <summary>
		/// Anything that is not spur, chain or belt, including USERGEARBOX and unknown values, is
		/// named GEAR BOX.
		/// </summary>
		private string getReducerName(string strReducer)
		{
			if ("SPURGEAR".Equals(strReducer))
				return "SPUR GEAR";
			else if ("CHAINSPROCKET".Equals(strReducer))
				return "CHAIN AND SPROCKET";
			else if ("BELTPULLEY".Equals(strReducer))
				return "BELT AND PULLEY";

			return "GEAR BOX";
		}
		
		/// <summary>
		/// Each row loads unit entity data for its quantity group before looking up the unit name:
		/// 11 for inertia, 1 for diameter, 8 for mass. getUnitItem is always called with the same
		/// group number that was passed to loadData.
		/// </summary>
		private void doBeltPulley(MechanicalComponent m_otempmechComp)
		{
			this.m_omechcomp = m_otempmechComp;

			m_objUnitEntity.loadData(11);
			intUnitID = m_omechcomp.getUnitID("DR_INERTIA");

			
			// Inertias whose key appears in hshInertiaDataToPrint for either reducer position are
			// printed through GenerateInertiaParameterRow instead of the plain parameter row.
			if (this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_1_BELT_DRIVER")
				|| this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_2_BELT_DRIVER"))
			{
				GenerateInertiaParameterRow("Driver Pulley Inertia", m_omechcomp.getValue("DR_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}
			else
			{
				GenerateParameterRow("Driver Pulley Inertia", m_omechcomp.getValue("DR_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}

			m_objUnitEntity.loadData(11);
			intUnitID = m_omechcomp.getUnitID("DN_INERTIA");


			if (this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_1_BELT_DRIVEN")
				|| this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_2_BELT_DRIVEN"))
			{
				this.GenerateInertiaParameterRow("Driven Pulley Inertia", m_omechcomp.getValue("DN_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}
			else
			{
				GenerateParameterRow("Driven Pulley Inertia", m_omechcomp.getValue("DN_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}

			m_objUnitEntity.loadData(1);
			intUnitID = m_omechcomp.getUnitID("DR_DIAMETER");
			GenerateParameterRow("Driver Pulley Diameter", m_omechcomp.getValue("DR_DIAMETER"), m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName);

			m_objUnitEntity.loadData(1);
			intUnitID = m_omechcomp.getUnitID("DN_DIAMETER");
			GenerateParameterRow("Driven Pulley Diameter", m_omechcomp.getValue("DN_DIAMETER"), m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName);

			m_objUnitEntity.loadData(8);
			intUnitID = m_omechcomp.getUnitID("BELT_MASS");
			GenerateParameterRow("Belt Mass", m_omechcomp.getValue("BELT_MASS"), m_objUnitEntity.getUnitItem(intUnitID, 8).UnitName);

			m_objUnitEntity.loadData(11);
			intUnitID = m_omechcomp.getUnitID("COUPLING_INERTIA");

			if (this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_1_BELT_COUPLING")
				|| this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_2_BELT_COUPLING"))
			{
				GenerateInertiaParameterRow("Coupling Inertia", m_omechcomp.getValue("COUPLING_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}
			else
			{
				GenerateParameterRow("Coupling Inertia", m_omechcomp.getValue("COUPLING_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}

			GenerateParameterRow("Efficiency", m_omechcomp.getValue("EFFICIENCY"), "%");
		}

		private void doSpurGear(MechanicalComponent m_otempmechComp)
		{
			this.m_omechcomp = m_otempmechComp;
			
			m_objUnitEntity.loadData(11);
			intUnitID = m_omechcomp.getUnitID("DR_GEAR_INERTIA");

			if (this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_1_SPUR_DRIVER")
				|| this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_2_SPUR_DRIVER"))
			{
				GenerateInertiaParameterRow("Driver Gear Inertia", m_omechcomp.getValue("DR_GEAR_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}
			else
			{
				GenerateParameterRow("Driver Gear Inertia", m_omechcomp.getValue("DR_GEAR_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}

			GenerateParameterRow("Number Of Teeth(Driver)", m_omechcomp.getValue("DR_GEAR_NO_OF_TEETH"), "");

			m_objUnitEntity.loadData(11);
			intUnitID = m_omechcomp.getUnitID("DN_GEAR_INERTIA");

			if (this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_1_SPUR_DRIVEN")
				|| this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_2_SPUR_DRIVEN"))
			{
				GenerateInertiaParameterRow("Driven Gear Inertia", m_omechcomp.getValue("DN_GEAR_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}
			else
			{
				GenerateParameterRow("Driven Gear Inertia", m_omechcomp.getValue("DN_GEAR_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}

			GenerateParameterRow("Number Of Teeth(Driven)", m_omechcomp.getValue("DN_GEAR_NO_OF_TEETH"), "");


			// No loadData call precedes this lookup. It relies on group 11 still being loaded from
			// the driven gear inertia above.
			intUnitID = m_omechcomp.getUnitID("COUPLING_INERTIA");
			if (this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_1_SPUR_COUPLING")
				|| this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_2_SPUR_COUPLING"))
			{
				GenerateInertiaParameterRow("Coupling Inertia", m_omechcomp.getValue("COUPLING_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}
			else
			{
				GenerateParameterRow("Coupling Inertia", m_omechcomp.getValue("COUPLING_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}
			
			GenerateParameterRow("Efficiency", m_omechcomp.getValue("EFFICIENCY"), "%");
		}

		private void doChainSprocket(MechanicalComponent m_otempmechComp)
		{
			this.m_omechcomp = m_otempmechComp;

			m_objUnitEntity.loadData(11);
			intUnitID = m_omechcomp.getUnitID("DRSP_INERTIA");

			if (this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_1_CHAIN_DRIVER")
				|| this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_2_CHAIN_DRIVER"))
			{
				GenerateInertiaParameterRow("Driver Sprocket Inertia", m_omechcomp.getValue("DRSP_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}
			else
			{
				GenerateParameterRow("Driver Sprocket Inertia", m_omechcomp.getValue("DRSP_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}

			m_objUnitEntity.loadData(1);
			intUnitID = m_omechcomp.getUnitID("DRSP_DIAMETER");
			GenerateParameterRow("Driver Sprocket Diameter", m_omechcomp.getValue("DRSP_DIAMETER"), m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName);
			GenerateParameterRow("Driver Sprocket Teeth", m_omechcomp.getValue("DRIVER_TEETH_NO"), "");

			m_objUnitEntity.loadData(11);
			intUnitID = m_omechcomp.getUnitID("DNSP_INERTIA");

			if (this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_1_CHAIN_DRIVEN")
				|| this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_2_CHAIN_DRIVEN"))
			{
				GenerateInertiaParameterRow("Driven Sprocket Inertia", m_omechcomp.getValue("DNSP_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}
			else
			{
				GenerateParameterRow("Driven Sprocket Inertia", m_omechcomp.getValue("DNSP_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}

			m_objUnitEntity.loadData(1);
			intUnitID = m_omechcomp.getUnitID("DNSP_DIAMETER");
			GenerateParameterRow("Driven Sprocket Diameter", m_omechcomp.getValue("DNSP_DIAMETER"), m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName);
			GenerateParameterRow("Driven Sprocket Teeth", m_omechcomp.getValue("DRIVEN_TEETH_NO"), "");

			m_objUnitEntity.loadData(8);
			intUnitID = m_omechcomp.getUnitID("CHAIN_MASS");
			GenerateParameterRow("Chain Mass", m_omechcomp.getValue("CHAIN_MASS"), m_objUnitEntity.getUnitItem(intUnitID, 8).UnitName);

			m_objUnitEntity.loadData(11);
			intUnitID = m_omechcomp.getUnitID("COUPLING_INERTIA");

			if (this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_1_CHAIN_COUPLING")
				|| this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_2_CHAIN_COUPLING"))
			{
				GenerateInertiaParameterRow("Coupling Inertia", m_omechcomp.getValue("COUPLING_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}
			else
			{
				GenerateParameterRow("Coupling Inertia", m_omechcomp.getValue("COUPLING_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}
			
			GenerateParameterRow("Efficiency", m_omechcomp.getValue("EFFICIENCY"), "%");
		}

		private void doUserDefinedGearBox(MechanicalComponent m_otempmechComp)
		{
			this.m_omechcomp = m_otempmechComp;

			m_objUnitEntity.loadData(11);
			intUnitID = m_omechcomp.getUnitID("GEARBOX_INERTIA");

			if (this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_1_GEAR")
				|| this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_2_GEAR"))
			{
				GenerateInertiaParameterRow("Reducer Inertia", m_omechcomp.getValue("GEARBOX_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}
			else
			{
				GenerateParameterRow("Reducer Inertia", m_omechcomp.getValue("GEARBOX_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}

			GenerateParameterRow("Ratio", m_omechcomp.getValue("REDUCTION_RATIO"), ":1");

			// This lookup also relies on group 11 having been loaded for the gearbox inertia
			// above.
			intUnitID = m_omechcomp.getUnitID("COUPLING_INERTIA");
			if (this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_1_GEAR_COUPLING")
				|| this.hshInertiaDataToPrint.ContainsKey("INERTIA_REDUCER_2_GEAR_COUPLING"))
			{
				GenerateInertiaParameterRow("Coupling Inertia", m_omechcomp.getValue("COUPLING_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}
			else
			{
				GenerateParameterRow("Coupling Inertia", m_omechcomp.getValue("COUPLING_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
			}
			GenerateParameterRow("Efficiency", m_omechcomp.getValue("EFFICIENCY"), "%");
		}

		/// <summary>
		/// The results come from the segment with the largest torque, which m_objSelector
		/// identifies. Only the acceleration torque is made absolute, so the thrust, loss and total
		/// torques keep their sign.
		/// </summary>
		private void getIntermediateResults(RotaryReflections m_oRotary, string m_strTitle)
		{
			int nSegNo = 0;
			try
			{
				nSegNo = m_objSelector.SegmentNoWithMaxTorque;
					// The numeric arguments select SI items of the reflection and the unit groups
					// to convert to. Group 10 is used for torques, 11 for inertia and 4 for
					// velocity, matching the groups in displayIntermediateResults.
					fMaxAccelTor = System.Math.Abs(convertToUserSelected(m_oRotary.items(nSegNo).getSIValue(12), 10));
					fTotalInertia = convertToUserSelected(m_oRotary.items(nSegNo).getSIValue(7), 11);
					fThrustTorque = convertToUserSelected(m_oRotary.items(nSegNo).getSIValue(8), 10);
					fLoadLossTorque = convertToUserSelected(m_oRotary.items(nSegNo).getSIValue(16), 10);
					fTotalTorque = convertToUserSelected(m_oRotary.items(nSegNo).getSIValue(17), 10);
					
					if (bPrintMaxVel)
					{
						fMaxVel = convertToUserSelected(m_objSelector.MaxVelocityOverAllSegments, 4);
					}
				//display parameters
					displayIntermediateResults(m_strTitle);

				} 
				catch (Exception e )
				{
					// A failure is written out as an HTML comment, so it never shows on the
					// printed page and the result rows for this shaft are skipped.
					out_Renamed.println("<!-- Caught Exception. Reason:" + e.ToString() +
						" .segment Index = " + nSegNo + "-->");
				}

		
		}
		/// <summary>
		/// Every value is printed in the default unit of its group, which matches the conversion
		/// done in getIntermediateResults.
		/// </summary>
		private void displayIntermediateResults(string strType)
		{
			try
			{
				GenerateTitle(strType, "Images/gauge_print_ico.gif");

				if (bPrintMaxVel)
				{
				m_objUnitEntity.loadData(4);
				intUnitID = UnitSelection.getDefaultUnitID(4);
				GenerateParameterRow("Max Velocity", fMaxVel, m_objUnitEntity.getUnitItem(intUnitID, 4).UnitName);
				}

				m_objUnitEntity.loadData(11);
				intUnitID = UnitSelection.getDefaultUnitID(11);
				GenerateParameterRow("Total Inertia", fTotalInertia, m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);

				m_objUnitEntity.loadData(10);
				intUnitID = UnitSelection.getDefaultUnitID(10);
				GenerateParameterRow("Acceleration Torque", fMaxAccelTor, m_objUnitEntity.getUnitItem(intUnitID, 10).UnitName);
				GenerateParameterRow("Thrust Torque", fThrustTorque, m_objUnitEntity.getUnitItem(intUnitID, 10).UnitName);
				GenerateParameterRow("Load Loss Torque", fLoadLossTorque, m_objUnitEntity.getUnitItem(intUnitID, 10).UnitName);
				GenerateParameterRow("Total Torque", fTotalTorque, m_objUnitEntity.getUnitItem(intUnitID, 10).UnitName);

		
			}
			catch (System.Exception )
			{
				
					// The stored results are only reset after a failure, so rows already generated
					// before the exception keep the earlier values.
					fTotalInertia = 0.0f;
					fMaxAccelTor = 0.0f;
					fTotalTorque = 0.0f;
					fLoadLossTorque = 0.0f;
					fThrustTorque = 0.0f;
					fMaxVel = 0.0f;
				
			}
		}

		/// <summary>
		/// The title depends on the nReducer field and not on the nNoOfReducers parameter. With one
		/// reducer, a second reducer other than NONE still labels the shaft as reducer 2. Any count
		/// other than 0, 1 or 2 returns an empty title.
		/// </summary>
		private string setTitle(int nNoOfReducers)
		{
			string strTitle = "";

			//Get Title (with reducer)
			if (nReducer == 0)
				strTitle = "PRE LOAD RESULTS - MOTOR OUTPUT SHAFT";

			else if (nReducer == 1)
			{
				//if NONE is Chosen
				if (strReducer2.Equals("NONE"))
				{
					strTitle = "PRE LOAD RESULTS - REDUCER 1 OUTPUT SHAFT";
				}
				else
				{
					strTitle = "PRE LOAD RESULTS - REDUCER 2 OUTPUT SHAFT";
				}
			}
			else if (nReducer == 2)
				strTitle = "PRE LOAD RESULTS - REDUCER 2 OUTPUT SHAFT ";
			return strTitle;
		}

		/// <summary>
		/// Only the first caret is handled, and everything after it becomes superscript. For
		/// example, "m/s^2" becomes "m/s&lt;sup&gt;2&lt;/sup&gt;". A null value is returned as
		/// null.
		/// </summary>
		private string getHtmlStringForUnit(string strUnit)
		{
			//Makes the string for Power of like m/s^2 to m/s<sup>2</sup>
			if (strUnit == null || strUnit.IndexOf("^") == -1)
				return strUnit;
			else
				return (strUnit.Substring(0,strUnit.IndexOf("^")) + "<sup>" +
					strUnit.Substring(strUnit.IndexOf("^") + 1 ) + "</sup>" );

		}

	}
}	
