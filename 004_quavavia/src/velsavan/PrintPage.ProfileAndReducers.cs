/*
 * Renders the motion profile, lift cam, reducer and intermediate torque sections of the printed
 * results page as HTML written through out_Renamed. doProfile either prints a segment table with a
 * velocity - time graph or, for a profile of automatic cams, sets the four cam unit-name fields
 * and then hands off to doAutoCamProfile, which needs those fields set first. Both graph routines
 * gather the points of all groups in one GraphData and write a GIF under PresentationPath that the
 * emitted img tag references by relative path. The reducer printers share m_objUnitEntity, the
 * intUnitID and m_omechcomp fields, and the hshInertiaDataToPrint keys that choose between
 * GenerateInertiaParameterRow and GenerateParameterRow. getIntermediateResults fills torque fields
 * that displayIntermediateResults then prints.
 */
namespace quavavia.velsavan
{
	using System;
	using System.Drawing;
	
	using sellaro.graph;


	using sellaro.webcd;
	using sellaro.data;
	using sellaro.units;
	using sellaro.motionprofile;
	using quavavia.motionProfile;
	using sellaro.sizing;


	public partial class PrintPage : ResultsPage
	{
		/// <summary>
		/// Prints one table row per automatic cam group and a ratio - master distance graph of all
		/// cams end to end. It reads the ratio and distance unit-name fields, so doProfile must set
		/// them before calling. It casts every group to AutomaticCam and uses the collection's
		/// master velocity as the speed for every cam.
		/// </summary>
		private void doAutoCamProfile()
		{
			
			string strHTML				= "";

			// Eight header cells: each cam row fills seven of them before its segment loop and the
			// cumulative cell after it, so the columns stay aligned.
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

			// One plot line on a 600 by 250 image; the point string is added to plot 1 after the
			// loop.
			cmpGraphImage objGraphImage = new cmpGraphImage(1, 600, 250);

			Color objColor = System.Drawing.Color.Black;

			objGraphImage.setPlotColor(1, ref objColor);

			objGraphImage.setXTitle("Master Distance");
			objGraphImage.setYTitle("Ratio");

			objGraphImage.setXUnit(m_strCamMasterDistanceUnitName);
			objGraphImage.setYUnit(m_strRatioUnitName);
			objGraphImage.setGraphTitle("Ratio - Master Distance Graph");

			strHTML += "</tr> \n";
			// nCamNo numbers cams for the S.No. column; nSegNo and nMotionSegmentCount are reset
			// from each cam's segment count.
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
			// fRatioCamMasterDist is the running x position of the graph; it is not reset between
			// cams, so it sums the master distance of every segment of every cam.
			float fRatioCamMasterDist = 0;
			// Master velocity in SI units: each x step is segment time times this, and each ratio
			// is slave velocity over this.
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
						// Per-group state fields are cleared at the start of each cam.
						binTB = false;
						m_objIndexing = null;
						m_objSegment = null;

						// Groups are numbered from 1, hence loop + 1.
						objGroup = objProfilePage.m_objGroupCollection.getGroup(loop + 1); 
						m_objAutoCam = (AutomaticCam) objGroup.objGroupPointer;
  
						
						nSegNo = m_objAutoCam.TotalSegmentsCount;
						nMotionSegmentCount = nSegNo;

						

						nCamNo += 1;

						string strCamShape , cCamType, strCamTB ;
						strCamShape = cCamType = strCamTB = "";
						strCamShape = m_objAutoCam.getParameter("CAM_SHAPE").StringValue;
						cCamType = m_objAutoCam.getParameter("CAM_TYPE").StringValue;
						
						// Codes that match no branch pass through unchanged and print as their raw
						// digit string. Example: type "1" and shape "2" are joined below as
						// "Recip-Mod-Trap".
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


						// These five values are printed as stored, in the cam's own units; only
						// the graph points below go through UnitConverter.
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

						// Each cam starts at the current running master distance with its start
						// ratio. The graph data is created once before the group loop, so the
						// line continues from where the previous cam ended.
						objGraphData.makeStringFromPoints(true, fRatioCamMasterDist, fStartRatio);
						// Segments are numbered from 1; the application type decides whether the
						// fetched segment is cast to RotarySegment or LinearSegment.
						for (int loop1 = 0; loop1 < nMotionSegmentCount; ++loop1)
						{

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

						    float fInitialVel  = objMotionSegment.getSIValue("INITIAL_VELOCITY");
							float fFinalVel    = objMotionSegment.getSIValue("FINAL_VELOCITY");
							float fAcc         = objMotionSegment.getSIValue("ACCELERATION");
							float fDisplacement= objMotionSegment.getSIValue("DISPLACEMENT");
							float fTime        = objMotionSegment.getSIValue("TIME");
							
							UnitConverter objConv = new UnitConverter();

						
							
							if (m_objPreferences.getParameter("APPLICATION_TYPE").StringValue.Equals("ROTARY"))
							{

								// The ratio at the segment's end is final slave velocity over
								// master velocity, converted from SI into the unit the cam's
								// END_RATIO uses. Example: final velocity 0.25 at master 0.5 gives
								// 0.5 before conversion.
								fEndRatioModified = (float) objConv.ConvertFromSI((fFinalVel / fProfileSpeed),RATIOENTITYID_ROTARY , m_objAutoCam.getUnitID("END_RATIO"));
							}
							else if (m_objPreferences.getParameter("APPLICATION_TYPE").StringValue.Equals("LINEAR"))
							{

								fEndRatioModified = (float)objConv.ConvertFromSI((fFinalVel / fProfileSpeed),RATIOENTITYID_LINEAR , m_objAutoCam.getUnitID("END_RATIO"));
							}


							

							// Master distance covered by the segment is its time times the master
							// velocity, converted from linear distance entity 1 into the
							// CAM_MASTER_DISTANCE unit. Example: 2 s at 0.5 m/s adds 1 m before
							// conversion.
							fRatioCamMasterDist += (float) objConv.ConvertFromSI(fTime * fProfileSpeed, 1  , m_objAutoCam.getUnitID("CAM_MASTER_DISTANCE"));

							// One point per segment end, so a cam with three segments adds its
							// start point plus three points.
							objGraphData.makeStringFromPoints(true, fRatioCamMasterDist, fEndRatioModified);
						}
						// The cumulative column prints the running master distance that the graph
						// has reached at the end of this cam.
						strHTML += "<td class='printNormal'>" + GetFormattedString(fRatioCamMasterDist, 0) + "</td>\n";
						strHTML += "</tr> \n";

					} // ends for loop (nCount representing each Group)

					// The points of all cams go in as one string after the loop, so the graph is a
					// single continuous line.
					objGraphImage.addPointParameters(1, objGraphData.GetPointString());
					// PDF1 and any other template write profileGraph_print.gif; only DOC1 writes
					// profileGraph_word.gif. The file is created or overwritten under
					// PresentationPath\SystemSizing\images, while the img tag below uses the
					// relative images folder.
					strFilePath = "profileGraph_print.gif";
				
					if (TemplatePage == (int)FILETYPE.PDF1)
							strFilePath = "profileGraph_print.gif";
					else if (TemplatePage == (int)FILETYPE.DOC1)
							strFilePath = "profileGraph_word.gif";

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
				// A failure appends the text error after the rows built so far; the table is still
				// closed below.
				strHTML += "error";
			}
			strHTML += "</tbody>";
			strHTML += "</table>";
			strHTML += "<br>";
			strHTML += "<center> \n";
			strHTML += "<img src='images/" + strFilePath + "' border='1'>";

			strHTML += "</center> \n";
			// The whole section is built as one string and written with a single println.
			out_Renamed.println(strHTML);
		}

		/// <summary>
		/// Prints the motion profile. A cam profile made of automatic cams goes to
		/// doAutoCamProfile, with the unit names of its first cam; any other profile is printed
		/// segment by segment, group by group as the profile page lists them, in the user's units,
		/// followed by its velocity - time graph.
		/// </summary>
		private void doProfile()
		{
			AdvancedMotionProfile objProfile = objProfilePage.m_objGroupCollection;
			bool bLinear = strAppType.Equals("LINEAR");

			// Only the first group's class decides the branch; an empty profile or a non-cam
			// domain goes to the segment table.
			if (objProfile.ProfileDomainType.Equals("CAMPROFILE") && objProfile.GroupCount > 0 &&
				objProfile.getGroup(1).vClassName.Equals("quavavia.motionProfile.AutomaticCam"))
			{
				// The cam table prints each cam's values in the units they were entered in, which
				// the profile page takes from the first cam for all of them.
				AutomaticCam objFirstCam = (AutomaticCam) objProfile.getGroup(1).objGroupPointer;
				// Entity 1 is linear distance and 2 rotary distance. Each loadData call loads the
				// entity whose unit list the following getUnitItem looks up, so the order of each
				// pair matters.
				int nDistEntity = bLinear ? 1 : 2;
				int nRatioEntity = bLinear ? RATIOENTITYID_LINEAR : RATIOENTITYID_ROTARY;
				m_objUnitEntity.loadData(nRatioEntity);
				m_strRatioUnitName = getHtmlStringForUnit(m_objUnitEntity.getUnitItem(objFirstCam.getUnitID("END_RATIO"), nRatioEntity).UnitName);
				m_objUnitEntity.loadData(nDistEntity);
				m_strSlaveDistanceUnitName = getHtmlStringForUnit(m_objUnitEntity.getUnitItem(objFirstCam.getUnitID("TOT_SLAVE_DISTANCE"), nDistEntity).UnitName);
				// Master distances are linear, as doAutoCamProfile converts them.
				m_objUnitEntity.loadData(1);
				m_strCamMasterDistanceUnitName = getHtmlStringForUnit(m_objUnitEntity.getUnitItem(objFirstCam.getUnitID("CAM_MASTER_DISTANCE"), 1).UnitName);
				m_strCycleMasterDistanceUnitName = getHtmlStringForUnit(m_objUnitEntity.getUnitItem(objFirstCam.getUnitID("CYCLE_MASTER_DISTANCE"), 1).UnitName);
				doAutoCamProfile();
				return;
			}

			// Entity IDs for the user's units, linear first: velocity 3/4, acceleration 5/6,
			// distance 1/2, load 8/11 and thrust 9/10; time uses 7 below. Rotary tables print
			// inertia and torque in the load and thrust columns.
			int nVelEntity = bLinear ? 3 : 4;
			int nAccEntity = bLinear ? 5 : 6;
			int nDistanceEntity = bLinear ? 1 : 2;
			int nLoadEntity = bLinear ? 8 : 11;
			int nThrustEntity = bLinear ? 9 : 10;
			string strLoadUnit = bLinear ? m_strLoadName : m_strInertiaName;
			string strThrustUnit = bLinear ? m_strThrustName : m_strTorqueName;

			string strHTML = "";
			strHTML += "<table cellspacing = '0' cellpadding = '1' border = \"1\" width= \"95%\" align=\"center\" bordercolor = '#CCCCCC'>\n";
			strHTML += "<tbody>\n";
			strHTML += "<tr bordercolor='#999999' bgcolor='#CCCCCC'> \n";
			strHTML += "<td class='printTableHead'>S.No.</td>\n";
			strHTML += "<td class='printTableHead'>Group</td>\n";
			strHTML += "<td class='printTableHead'>Initial Velocity (" + getHtmlStringForUnit(m_strVelName) + ")</td>\n";
			strHTML += "<td class='printTableHead'>Final Velocity (" + getHtmlStringForUnit(m_strVelName) + ")</td>\n";
			strHTML += "<td class='printTableHead'>Acceleration (" + getHtmlStringForUnit(m_strAccName) + ")</td>\n";
			strHTML += "<td class='printTableHead'>Distance (" + getHtmlStringForUnit(m_strLengthName) + ")</td>\n";
			strHTML += "<td class='printTableHead'>Time (" + getHtmlStringForUnit(m_strTimeName) + ")</td>\n";
			strHTML += "<td class='printTableHead'>Jerk (%)</td>\n";
			strHTML += "<td class='printTableHead'>" + (bLinear ? "Payload" : "Inertia") + " (" + getHtmlStringForUnit(strLoadUnit) + ")</td>\n";
			strHTML += "<td class='printTableHead'>" + (bLinear ? "Thrust" : "Torque") + " (" + getHtmlStringForUnit(strThrustUnit) + ")</td>\n";
			strHTML += "</tr> \n";

			cmpGraphImage objGraphImage = new cmpGraphImage(1, 600, 250);
			Color objColor = System.Drawing.Color.Black;
			objGraphImage.setPlotColor(1, ref objColor);
			objGraphImage.setXTitle("Time");
			objGraphImage.setYTitle("Velocity");
			objGraphImage.setXUnit(m_strTimeName);
			objGraphImage.setYUnit(m_strVelName);
			objGraphImage.setGraphTitle("Velocity - Time Graph");
			GraphData objGraphData = new GraphData();
			string strFilePath = null;
			int nSegNo = 0;

			try
			{
				for (int loop = 0; loop < objProfile.GroupCount; ++loop)
				{
					MotionGroup objGroup = objProfile.getGroup(loop + 1);
					m_objIndexing = null;
					m_objSegment = null;
					m_objCamSegment = null;
					// A single-segment group prints one row; an indexing group prints one row per
					// segment.
					int nSegments = 1;
					string strGroupName = "";

					// A group spanning several segments is an indexing profile; a one-segment
					// group holds a cam segment or the segment itself.
					if (objGroup.vEndIndex != objGroup.vStartIndex)
					{
						m_objIndexing = (IndexingProfile) objGroup.objGroupPointer;
						nSegments = m_objIndexing.Count;
						strGroupName = m_objIndexing.getParameter("NAME").StringValue;
					}
					else if (objGroup.vClassName.Equals(AdvancedMotionProfile.MOTIONCAM_CLASSNAME))
					{
						m_objCamSegment = (MotionCamSegment) objGroup.objGroupPointer;
						strGroupName = m_objCamSegment.getParameter("NAME").StringValue;
					}
					else
					{
						m_objSegment = (MotionSegment) objGroup.objGroupPointer;
						strGroupName = m_objSegment.getParameter("NAME").StringValue;
					}

					for (int k = 0; k < nSegments; ++k)
					{
						// Picks this row's segment: the k-th of an indexing profile, the first of
						// a cam segment, or the group's own segment.
						MotionSegment objSeg = m_objSegment;
						if (m_objIndexing != null)
							objSeg = m_objIndexing.getSegment(k + 1);
						else if (m_objCamSegment != null)
							objSeg = m_objCamSegment.getSegment(1);

						float fInitialVel = objSeg.getSIValue("INITIAL_VELOCITY");
						float fFinalVel = objSeg.getSIValue("FINAL_VELOCITY");
						float fAcc = objSeg.getSIValue("ACCELERATION");
						float fTime = objSeg.getSIValue("TIME");
						// Jerk is read with getValue as a stored percentage, not through
						// getSIValue.
						float fJerk = objSeg.getValue("JERK_PERCENTAGE");
						float fLoad = 0;
						float fThrust = 0;
						// A segment without load prints 0 in both load columns.
						if (objSeg.Load != null)
						{
							if (bLinear)
							{
								fLoad = ((LinearLoadParameter) objSeg.Load).SILoad;
								fThrust = ((LinearLoadParameter) objSeg.Load).SIThrust;
							}
							else
							{
								fLoad = ((RotaryLoadParameter) objSeg.Load).SIInertia;
								fThrust = ((RotaryLoadParameter) objSeg.Load).SITorque;
							}
						}

						// nSegNo numbers rows across all groups and is reported in the exception
						// comment below.
						nSegNo++;
						strHTML += "<tr> \n";
						strHTML += "<td class='printNormal'>" + nSegNo + "</td>\n";
						// Group names are HTML-encoded; the numeric cells come from
						// GetFormattedString.
						strHTML += "<td class='printNormal'>" + System.Net.WebUtility.HtmlEncode(strGroupName) + "</td>\n";
						strHTML += "<td class='printNormal'>" + GetFormattedString(convertToUserSelected(fInitialVel, nVelEntity), 0) + "</td>\n";
						strHTML += "<td class='printNormal'>" + GetFormattedString(convertToUserSelected(fFinalVel, nVelEntity), 0) + "</td>\n";
						strHTML += "<td class='printNormal'>" + GetFormattedString(convertToUserSelected(fAcc, nAccEntity), 0) + "</td>\n";
						strHTML += "<td class='printNormal'>" + GetFormattedString(convertToUserSelected(objSeg.getSIValue("DISPLACEMENT"), nDistanceEntity), 0) + "</td>\n";
						strHTML += "<td class='printNormal'>" + GetFormattedString(convertToUserSelected(fTime, 7), 0) + "</td>\n";
						strHTML += "<td class='printNormal'>" + GetFormattedString(fJerk, 0) + "</td>\n";
						strHTML += "<td class='printNormal'>" + GetFormattedString(convertToUserSelected(fLoad, nLoadEntity), 0) + "</td>\n";
						strHTML += "<td class='printNormal'>" + GetFormattedString(convertToUserSelected(fThrust, nThrustEntity), 0) + "</td>\n";
						strHTML += "</tr> \n";

						// Each segment continues the curve from where the last one ended. The jerk
						// percentage over 200 is the share of the time in each jerk ramp, and the
						// curve's peak acceleration is the one that reaches the final velocity in
						// the shown units.
						float fVi = convertToUserSelected(fInitialVel, nVelEntity);
						float fVf = convertToUserSelected(fFinalVel, nVelEntity);
						float fT = convertToUserSelected(fTime, 7);
						float fJp = fJerk / 200;
						// Example: Vi 0, Vf 10, T 2 and jerk 50 give fJp 0.25 and a peak
						// acceleration of 10 / (2 * 0.75) = 6.67. A zero time gives 0 and avoids
						// dividing by zero.
						float fPeakAcc = (fT > 0) ? (fVf - fVi) / (fT * (1 - fJp)) : 0;
						objGraphData.setGraphParameters(fVi, fVf, fPeakAcc, fT, 0, fJp);
						// Only the first row starts a new curve; every later row appends to it.
						objGraphData.makeString(nSegNo > 1);
					}
				}

				objGraphImage.addPointParameters(1, objGraphData.GetPointString());
				strFilePath = "profileGraph_print.gif";
				// Any template other than DOC1 writes profileGraph_print.gif.
				if (TemplatePage == (int)FILETYPE.DOC1)
					strFilePath = "profileGraph_word.gif";
				objGraphImage.generateGif(new System.IO.FileStream(PresentationPath +
					"\\SystemSizing\\images\\" + strFilePath, System.IO.FileMode.Create));
			}
			catch (Exception eReport)
			{
				// A failure keeps the rows built so far and adds an HTML comment with the message
				// and the last row number. The image is skipped unless its file name was already
				// chosen.
				strHTML += "<!-- Caught Exception. Reason:" + eReport.Message + " .segment Index = " + nSegNo + "-->";
			}
			strHTML += "</tbody>";
			strHTML += "</table>";
			strHTML += "<br>";
			if (strFilePath != null)
				strHTML += "<center><img src='images/" + strFilePath + "' border='1'></center> \n";
			out_Renamed.println(strHTML);
		}

		/// <summary>
		/// Prints the lift cam of each profile group that has one: its segment range, its peak
		/// and RMS thrust (torque for a rotary application) in the user's units, and either its
		/// thrust - distance points or its peak load.
		/// </summary>
		private void doLiftCAMParameters()
		{
			AdvancedMotionProfile objProfile = objProfilePage.m_objGroupCollection;
			bool bLinear = strAppType.Equals("LINEAR");
			int nThrustEntity = bLinear ? 9 : 10;
			string strThrustUnit = bLinear ? m_strThrustName : m_strTorqueName;
			string strThrust = bLinear ? "Thrust" : "Torque";

			for (int loop = 0; loop < objProfile.GroupCount; ++loop)
			{
				// A group whose analysis pointer is null has no lift cam and prints nothing.
				m_objLiftCam = (LiftCam) objProfile.getGroup(loop + 1).getAnalysisProfilePointer();
				if (m_objLiftCam == null)
					continue;

				out_Renamed.println("<br>");
				out_Renamed.println("  <table width='100%' border='0' cellspacing='0' cellpadding='2' align='center'>");
				// Each lift cam gets its own outer table, titled with its 1-based group number.
				GenerateTitle("Lift Cam - Group " + (loop + 1), "Images/index_ico.gif");
				try
				{
					// The segment range and point count print as raw floats with no unit.
					GenerateParameterRow("Cam Start Segment", m_objLiftCam.getFloatValue("CAM_START_SEGMENT"), "");
					GenerateParameterRow("Cam End Segment", m_objLiftCam.getFloatValue("CAM_END_SEGMENT"), "");
					GenerateParameterRow("No. of Points", m_objLiftCam.getFloatValue("NO_OF_SEGMENTS"), "");
					// Peak and RMS values are converted from SI into the user's thrust or torque
					// unit.
					GenerateParameterRow("Peak " + strThrust, convertToUserSelected(m_objLiftCam.getSIValue("LIFT_PEAK_THRUST"), nThrustEntity), strThrustUnit);
					GenerateParameterRow("RMS " + strThrust, convertToUserSelected(m_objLiftCam.getSIValue("LIFT_RMS_THRUST"), nThrustEntity), strThrustUnit);

					if (m_objLiftCam.getFloatValue("CAM_TYPE") == (float)liftCamType.THRUST_VS_DISTANCE)
					{
						// The points are printed as the profile page entered them.
						string[] arrThrust = m_objLiftCam.getStringValue("THRUST_ARRAY").Split(',');
						string[] arrDist = m_objLiftCam.getStringValue("DISTANCE_ARRAY").Split(',');
						out_Renamed.println("<tr><td colspan='6'>");
						out_Renamed.println("<table cellspacing = '0' cellpadding = '1' border = '1' width= '60%' align='center' bordercolor = '#CCCCCC'>");
						out_Renamed.println("<tr bgcolor='#CCCCCC'><td class='printTableHead'>Point</td><td class='printTableHead'>Distance</td><td class='printTableHead'>" + strThrust + "</td></tr>");
						// Rows stop at the shorter list: thrust "10,20,30" with distance "1,2"
						// prints two points. Every entry is HTML-encoded.
						for (int i = 0; i < arrThrust.Length && i < arrDist.Length; i++)
							out_Renamed.println("<tr><td class='printNormal'>" + (i + 1) + "</td><td class='printNormal'>" + System.Net.WebUtility.HtmlEncode(arrDist[i]) + "</td><td class='printNormal'>" + System.Net.WebUtility.HtmlEncode(arrThrust[i]) + "</td></tr>");
						out_Renamed.println("</table>");
						out_Renamed.println("</td></tr>");
					}
					else
					{
						GenerateParameterRow("Cam Peak Load", m_objLiftCam.getFloatValue("CAM_PEAK_LOAD"), "");
					}
				}
				catch (Exception e)
				{
					// On failure the rows already printed stay, a comment records the group
					// number, and the outer table is still closed below.
					out_Renamed.println("<!-- Caught Exception. Reason:" + e.Message + " .group Index = " + (loop + 1) + "-->");
				}
				out_Renamed.println("  </table>");
			}
			// The field is cleared after the last group.
			m_objLiftCam = null;
		}

		/// <summary>
		/// Dispatches to one reducer printer. A SIMPLE entry type always prints as a user gear box
		/// whatever strReducer says; a reducer name that matches no branch prints nothing.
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
		/// Display name for a reducer code; any code not listed, USERGEARBOX and null included,
		/// gives GEAR BOX.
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
		/// Prints a belt and pulley reducer. Each value prints as entered, beside the name of the
		/// unit its parameter was entered in, looked up after loading that parameter's entity (11
		/// inertia, 1 length, 8 mass). An inertia row uses GenerateInertiaParameterRow when
		/// hshInertiaDataToPrint holds its key for reducer 1 or reducer 2, and GenerateParameterRow
		/// otherwise.
		/// </summary>
		private void doBeltPulley(MechanicalComponent m_otempmechComp)
		{
			// The component is kept in the m_omechcomp field, and intUnitID is overwritten before
			// each lookup.
			this.m_omechcomp = m_otempmechComp;

			m_objUnitEntity.loadData(11);
			intUnitID = m_omechcomp.getUnitID("DR_INERTIA");

			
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

			// Efficiency gets a fixed percent sign rather than a unit lookup.
			GenerateParameterRow("Efficiency", m_omechcomp.getValue("EFFICIENCY"), "%");
		}

		/// <summary>
		/// Prints a spur gear reducer in the same pattern as doBeltPulley, with the SPUR keys
		/// choosing the inertia printer; tooth counts print with no unit.
		/// </summary>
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


			// There is no loadData here: the lookup passes entity 11, which the driven gear step
			// left loaded.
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

		/// <summary>
		/// Prints a chain and sprocket reducer in the same pattern, with the CHAIN keys choosing
		/// the inertia printer; tooth counts print with no unit.
		/// </summary>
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

		/// <summary>
		/// Prints a user gear box in the same pattern, with the GEAR keys choosing the inertia
		/// printer.
		/// </summary>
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

			// The reduction ratio prints with a :1 suffix in place of a unit.
			GenerateParameterRow("Ratio", m_omechcomp.getValue("REDUCTION_RATIO"), ":1");

			// The coupling lookup passes entity 11, which is still loaded from the gearbox inertia
			// step.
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
		/// Takes the reflected rotary values of the segment that m_objSelector reports as having
		/// the largest torque and converts them into the user's units. By index: 12 fills
		/// acceleration torque (stored as its magnitude), 7 total inertia, 8 thrust torque, 16 load
		/// loss torque and 17 total torque. It then prints them through displayIntermediateResults.
		/// </summary>
		private void getIntermediateResults(RotaryReflections m_oRotary, string m_strTitle)
		{
			int nSegNo = 0;
			try
			{
				nSegNo = m_objSelector.SegmentNoWithMaxTorque;
					fMaxAccelTor = System.Math.Abs(convertToUserSelected(m_oRotary.items(nSegNo).getSIValue(12), 10));
					fTotalInertia = convertToUserSelected(m_oRotary.items(nSegNo).getSIValue(7), 11);
					fThrustTorque = convertToUserSelected(m_oRotary.items(nSegNo).getSIValue(8), 10);
					fLoadLossTorque = convertToUserSelected(m_oRotary.items(nSegNo).getSIValue(16), 10);
					fTotalTorque = convertToUserSelected(m_oRotary.items(nSegNo).getSIValue(17), 10);
					
					// Max velocity is taken over all segments, not from the max-torque segment,
					// and only when bPrintMaxVel is set.
					if (bPrintMaxVel)
					{
						fMaxVel = convertToUserSelected(m_objSelector.MaxVelocityOverAllSegments, 4);
					}
				//display parameters
					displayIntermediateResults(m_strTitle);

				} 
				catch (Exception e )
				{
					// A failure writes an HTML comment with the segment number and skips the
					// display.
					out_Renamed.println("<!-- Caught Exception. Reason:" + e.ToString() +
						" .segment Index = " + nSegNo + "-->");
				}

		
		}
		/// <summary>
		/// Prints the stored results under a gauge title, each labelled with the name of the
		/// default unit for its entity: 4 velocity, 11 inertia and 10 torque.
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
				// All four torque rows share the unit found here.
				intUnitID = UnitSelection.getDefaultUnitID(10);
				GenerateParameterRow("Acceleration Torque", fMaxAccelTor, m_objUnitEntity.getUnitItem(intUnitID, 10).UnitName);
				GenerateParameterRow("Thrust Torque", fThrustTorque, m_objUnitEntity.getUnitItem(intUnitID, 10).UnitName);
				GenerateParameterRow("Load Loss Torque", fLoadLossTorque, m_objUnitEntity.getUnitItem(intUnitID, 10).UnitName);
				GenerateParameterRow("Total Torque", fTotalTorque, m_objUnitEntity.getUnitItem(intUnitID, 10).UnitName);

		
			}
			catch (System.Exception )
			{
				
					// Any failure zeroes the six stored results; rows already written stay in the
					// output.
					fTotalInertia = 0.0f;
					fMaxAccelTor = 0.0f;
					fTotalTorque = 0.0f;
					fLoadLossTorque = 0.0f;
					fThrustTorque = 0.0f;
					fMaxVel = 0.0f;
				
			}
		}

		/// <summary>
		/// Builds the pre load title from the nReducer field, not from the argument. 0 gives the
		/// motor shaft and 2 gives reducer 2. 1 gives reducer 1 when strReducer2 is NONE and
		/// reducer 2 otherwise. Any other value gives an empty title.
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
		/// Turns everything after the first caret into a superscript, so m/s^2 becomes
		/// m/s&lt;sup&gt;2&lt;/sup&gt;. A null name or one without a caret comes back unchanged;
		/// the text is not HTML-encoded.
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
