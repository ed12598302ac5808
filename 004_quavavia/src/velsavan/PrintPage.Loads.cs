/*
 * Builds the input-parameter section of a printed sizing report, with one method per mechanism or
 * load: a leadscrew, feed roll, conveyor, chain and sprocket, rack and pinion, user-defined rotary
 * load or rotary table. Each row follows the same steps: load a unit category into
 * m_objUnitEntity, read a unit id into the shared intUnitID field, then pass a label, the value
 * and the looked-up unit name to GenerateParameterRow. An inertia row goes to
 * GenerateInertiaParameterRow instead when hshInertiaDataToPrint holds that row's key. The linear
 * methods read m_omechcomp, and all of them except the leadscrew also read the LinearLoad cast
 * from m_objLoad. The rotary methods read m_objRotaryLoad. When an exception occurs, the conveyor
 * and chain-sprocket methods null the shared fields and rethrow it wrapped in a SizingException,
 * while the other methods catch it and stop adding rows.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Resources;
using sellaro.exception;
using sellaro.units;
using sellaro.sizing;
using quavavia.mechanicalcomponent;

namespace quavavia.velsavan
{
    public partial class PrintPage : ResultsPage
    {
        #region "Private Methods"

        /// <summary>
        /// Generates the print report for Linear Leadscrew component.
        /// </summary>
        private void doleadscrew()
        {
            // Every row of this method sits in one try block, so the first failing cast or lookup
            // ends the section. Rows generated before it are not removed here, and the caller sees
            // no exception.
            try
            {
                // The category number given to loadData is the same number passed to getUnitItem
                // on this row. A new row should pair the two numbers the same way and reload
                // before it resolves its unit id.
                m_objUnitEntity.loadData(8);
                // getUnitID is reached through a cast to MSLeadScrew, while getValue is called on
                // m_omechcomp as declared. If the component is some other type, this first cast
                // throws, the catch runs and no leadscrew rows are produced at all.
                intUnitID = ((MSLeadScrew)m_omechcomp).getUnitID("TABLE_MASS");
                // The value and its unit id are read with the same key. The printed unit is
                // therefore whatever unit id the component reports for TABLE_MASS, not a fixed
                // unit.
                GenerateParameterRow("Table Mass", m_omechcomp.getValue("TABLE_MASS"), m_objUnitEntity.getUnitItem(intUnitID, 8).UnitName);

                m_objUnitEntity.loadData(8);
                intUnitID = ((MSLeadScrew)m_omechcomp).getUnitID("CAR_MASS");
                // This row is labelled Load Mass but reads the CAR_MASS key. The label text and
                // the key are independent, so changing one alone changes only the printed text or
                // only the value.
                GenerateParameterRow("Load Mass", m_omechcomp.getValue("CAR_MASS"), m_objUnitEntity.getUnitItem(intUnitID, 8).UnitName);

                m_objUnitEntity.loadData(9);
                intUnitID = ((MSLeadScrew)m_omechcomp).getUnitID("LS_THRUST");
                GenerateParameterRow("Const Speed Thrust Force", m_omechcomp.getValue("LS_THRUST"), m_objUnitEntity.getUnitItem(intUnitID, 9).UnitName);

                m_objUnitEntity.loadData(10);
                intUnitID = ((MSLeadScrew)m_omechcomp).getUnitID("PL_TORQUE");
                GenerateParameterRow("Preload", m_omechcomp.getValue("PL_TORQUE"), m_objUnitEntity.getUnitItem(intUnitID, 10).UnitName);

                // Friction is printed without a unit lookup. No loadData call is needed, and
                // intUnitID keeps the id from the preceding row.
                GenerateParameterRow("Coeff Of Friction", m_omechcomp.getValue("COF_FRICTION"), "");

                m_objUnitEntity.loadData(26);
                intUnitID = ((MSLeadScrew)m_omechcomp).getUnitID("PITCH");
                // This row is labelled Lead but reads the PITCH key, and it uses category 26 for
                // both the load and the lookup.
                GenerateParameterRow("Lead", m_omechcomp.getValue("PITCH"), m_objUnitEntity.getUnitItem(intUnitID, 26).UnitName);

                m_objUnitEntity.loadData(11);
                intUnitID = ((MSLeadScrew)m_omechcomp).getUnitID("INERTIA");
                // The choice between the two row builders rests only on a key check. For example,
                // if hshInertiaDataToPrint contains INERTIA_LEADSCREW but not
                // INERTIA_LEADSCREW_COUPLING, this Inertia row goes to GenerateInertiaParameterRow
                // and the Coupling Inertia row below goes to GenerateParameterRow. The label,
                // value and unit arguments are the same in either branch.
                if (hshInertiaDataToPrint.ContainsKey("INERTIA_LEADSCREW"))
                    GenerateInertiaParameterRow("Inertia", m_omechcomp.getValue("INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
                else
                    GenerateParameterRow("Inertia", m_omechcomp.getValue("INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);


                m_objUnitEntity.loadData(11);
                intUnitID = ((MSLeadScrew)m_omechcomp).getUnitID("COUPLING_INERTIA");
                // The coupling inertia row checks its own key, so its builder is chosen
                // independently of the main inertia row above.
                if (hshInertiaDataToPrint.ContainsKey("INERTIA_LEADSCREW_COUPLING"))
                    GenerateInertiaParameterRow("Coupling Inertia", m_omechcomp.getValue("COUPLING_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
                else
                    GenerateParameterRow("Coupling Inertia", m_omechcomp.getValue("COUPLING_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);

                // Efficiency is given a literal percent sign as its unit instead of a unit lookup.
                GenerateParameterRow("Efficiency", m_omechcomp.getValue("EFFICIENCY"), "%");

                //Counterbalance Weight
                m_objUnitEntity.loadData(8);
                intUnitID = ((MSLeadScrew)m_omechcomp).getUnitID("COUNTERBALANCE_MASS");
                GenerateParameterRow("Counterbalance Mass", m_omechcomp.getValue("COUNTERBALANCE_MASS"), m_objUnitEntity.getUnitItem(intUnitID, 8).UnitName);

                m_objUnitEntity.loadData(27);
                intUnitID = ((MSLeadScrew)m_omechcomp).getUnitID("ORIENTATION");
                // Orientation also goes through a unit lookup, with category 27. The text printed
                // beside its value comes from getUnitItem, as it does for the measured rows.
                GenerateParameterRow("Leadscrew Orientation", m_omechcomp.getValue("ORIENTATION"), m_objUnitEntity.getUnitItem(intUnitID, 27).UnitName);

            }
            catch (Exception ex)
            {
                // On any failure, m_omechcomp is replaced with a fresh MSLeadScrew, and the caller
                // sees that new object after this method returns. The exception is not rethrown.
                m_omechcomp = new mechanicalcomponent.MSLeadScrew();
            }
        }

        /// <summary>
        /// Generates the print report for Feed_Roll component.
        /// </summary>
        private void doFeedRoll()
        {
            // The load cast happens before the try block. If m_objLoad holds an object that is not
            // a LinearLoad, the InvalidCastException reaches the caller instead of the catch
            // below, and no feed roll rows are produced. m_oLinearLoad is set before any row is
            // built, so it keeps this value even when a later row fails.
            m_oLinearLoad = (LinearLoad)m_objLoad;
            try
            {
                m_objUnitEntity.loadData(1);
                // intUnitID is a shared field that every row overwrites, so each row must read it
                // only after its own assignment. Here it takes the driver diameter unit from
                // MSFeedRoll.
                intUnitID = ((MSFeedRoll)m_omechcomp).getUnitID("DRIVER_DIAMETER");
                GenerateParameterRow("Driver Roller Diameter", m_omechcomp.getValue("DRIVER_DIAMETER"), m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName);

                m_objUnitEntity.loadData(11);
                intUnitID = ((MSFeedRoll)m_omechcomp).getUnitID("DRIVER_INERTIA");
                if (hshInertiaDataToPrint.ContainsKey("INERTIA_FEEDROLL_DRIVER"))
                    GenerateInertiaParameterRow("Driver Roller Inertia", m_omechcomp.getValue("DRIVER_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
                else
                    GenerateParameterRow("Driver Roller Inertia", m_omechcomp.getValue("DRIVER_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);

                // The driven diameter follows an inertia category load, so the diameter category
                // is loaded again before its unit lookup.
                m_objUnitEntity.loadData(1);
                intUnitID = ((MSFeedRoll)m_omechcomp).getUnitID("DRIVEN_DIAMETER");
                GenerateParameterRow("Driven Roller Diameter", m_omechcomp.getValue("DRIVEN_DIAMETER"), m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName);

                m_objUnitEntity.loadData(11);
                intUnitID = ((MSFeedRoll)m_omechcomp).getUnitID("DRIVEN_INERTIA");
                if (hshInertiaDataToPrint.ContainsKey("INERTIA_FEEDROLL_DRIVEN"))
                    GenerateInertiaParameterRow("Driven Roller Inertia", m_omechcomp.getValue("DRIVEN_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
                else
                    GenerateParameterRow("Driven Roller Inertia", m_omechcomp.getValue("DRIVEN_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);

                m_objUnitEntity.loadData(11);
                intUnitID = ((MSFeedRoll)m_omechcomp).getUnitID("COUPLING_INERTIA");
                // The feed roll coupling inertia has its own key, separate from the driver and
                // driven rollers. Each of the three inertia rows chooses its builder on its own.
                if (hshInertiaDataToPrint.ContainsKey("INERTIA_FEEDROLL_COUPLING"))
                    GenerateInertiaParameterRow("Coupling Inertia", m_omechcomp.getValue("COUPLING_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
                else
                    GenerateParameterRow("Coupling Inertia", m_omechcomp.getValue("COUPLING_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);

                m_objUnitEntity.loadData(8);
                intUnitID = ((MSFeedRoll)m_omechcomp).getUnitID("MATERIAL_MASS");
                GenerateParameterRow("Material Mass", m_omechcomp.getValue("MATERIAL_MASS"), m_objUnitEntity.getUnitItem(intUnitID, 8).UnitName);

                m_objUnitEntity.loadData(9);
                intUnitID = ((MSFeedRoll)m_omechcomp).getUnitID("ROLLER_TENSION");
                // Material Tension takes its unit id from the component. The next row takes both
                // its value and its unit id from the linear load instead.
                GenerateParameterRow("Material Tension", m_omechcomp.getValue("ROLLER_TENSION"), m_objUnitEntity.getUnitItem(intUnitID, 9).UnitName);

                // No loadData call precedes this row, so it relies on the category loaded for the
                // tension row just above, which matches the 9 passed to getUnitItem. A row with a
                // different category placed between the two would need a reload here. The thrust
                // value and its unit id both come from m_oLinearLoad.LoadParameters, not from the
                // feed roll component.
                intUnitID = m_oLinearLoad.LoadParameters.ThrustUnit;
                GenerateParameterRow("Material Opposing Force", m_oLinearLoad.LoadParameters.getThrust(), m_objUnitEntity.getUnitItem(intUnitID, 9).UnitName);

            }
            catch (Exception ex)
            {
                // On failure, both fields are replaced with fresh objects and the exception is
                // dropped. Rows generated before the failure stay in place.
                m_omechcomp = new mechanicalcomponent.MSFeedRoll();
                // The replacement LinearLoad is stored only in m_oLinearLoad. m_objLoad still
                // holds the load that was cast at the top of the method.
                m_oLinearLoad = new sellaro.sizing.LinearLoad();
            }
        }

        /// <summary>
        /// Generates the print report for Conveyor Belt component.
        /// </summary>
        private void doConveyor()
        {
            // As in the feed roll method, the load cast happens before the try block. A load of
            // the wrong type reaches the caller as a plain cast exception, without the
            // SizingException wrapping done in the catch below.
            m_oLinearLoad = (LinearLoad)m_objLoad;
            try
            {
                m_objUnitEntity.loadData(1);
                intUnitID = ((MSConveyor)m_omechcomp).getUnitID("DRIVER_DIAMETER");
                GenerateParameterRow("Driver Roller Diameter", m_omechcomp.getValue("DRIVER_DIAMETER"), m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName);

                m_objUnitEntity.loadData(11);
                intUnitID = ((MSConveyor)m_omechcomp).getUnitID("DRIVER_INERTIA");

                // The conveyor's inertia keys name the driver pulley, driven pulley, idler and
                // coupling separately. A key that is present affects only its own row.
                if (hshInertiaDataToPrint.ContainsKey("INERTIA_CONVEYOR_DRIVER_PULLEY"))
                    GenerateInertiaParameterRow("Driver Roller Inertia", m_omechcomp.getValue("DRIVER_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
                else
                    GenerateParameterRow("Driver Roller Inertia", m_omechcomp.getValue("DRIVER_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);


                m_objUnitEntity.loadData(1);
                intUnitID = ((MSConveyor)m_omechcomp).getUnitID("DRIVEN_DIAMETER");
                GenerateParameterRow("Driven Roller Diameter", m_omechcomp.getValue("DRIVEN_DIAMETER"), m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName);

                m_objUnitEntity.loadData(11);
                intUnitID = ((MSConveyor)m_omechcomp).getUnitID("DRIVEN_INERTIA");
                if (hshInertiaDataToPrint.ContainsKey("INERTIA_CONVEYOR_DRIVEN_PULLEY"))
                    GenerateInertiaParameterRow("Driven Roller Inertia", m_omechcomp.getValue("DRIVEN_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
                else
                    GenerateParameterRow("Driven Roller Inertia", m_omechcomp.getValue("DRIVEN_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);

                // The idler rows come after the driven rows, so the conveyor section lists driver,
                // driven, idler and then coupling.
                m_objUnitEntity.loadData(1);
                intUnitID = ((MSConveyor)m_omechcomp).getUnitID("IDLER_DIAMETER");
                GenerateParameterRow("Idler Roller Diameter", m_omechcomp.getValue("IDLER_DIAMETER"), m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName);


                m_objUnitEntity.loadData(11);
                intUnitID = ((MSConveyor)m_omechcomp).getUnitID("IDLER_INERTIA");
                if (hshInertiaDataToPrint.ContainsKey("INERTIA_CONVEYOR_IDLER"))
                    GenerateInertiaParameterRow("Idler Roller Inertia", m_omechcomp.getValue("IDLER_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
                else
                    GenerateParameterRow("Idler Roller Inertia", m_omechcomp.getValue("IDLER_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);

                m_objUnitEntity.loadData(11);
                // This row casts to Conveyor in the sellaro.mechanicalcomponent namespace, while
                // every other row in this method casts to MSConveyor. Changes to either type's
                // getUnitID need to keep this row working.
                intUnitID = ((sellaro.mechanicalcomponent.Conveyor)m_omechcomp).getUnitID("COUPLING_INERTIA");
                if (hshInertiaDataToPrint.ContainsKey("INERTIA_CONVEYOR_COUPLING"))
                    GenerateInertiaParameterRow("Coupling Inertia", m_omechcomp.getValue("COUPLING_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
                else
                    GenerateParameterRow("Coupling Inertia", m_omechcomp.getValue("COUPLING_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);

                // The belt mass row loads the category that the Load Mass row below also depends
                // on.
                m_objUnitEntity.loadData(8);
                intUnitID = ((MSConveyor)m_omechcomp).getUnitID("BELT_MASS");
                GenerateParameterRow("Belt Mass", m_omechcomp.getValue("BELT_MASS"), m_objUnitEntity.getUnitItem(intUnitID, 8).UnitName);

                // The Load Mass value and its unit id come from the linear load parameters. The
                // unit lookup reuses the category loaded for Belt Mass, because no loadData call
                // precedes it.
                intUnitID = m_oLinearLoad.LoadParameters.LoadUnit;
                GenerateParameterRow("Load Mass", m_oLinearLoad.LoadParameters.getLoad(), m_objUnitEntity.getUnitItem(intUnitID, 8).UnitName);

                // The conveyor reads friction from COF_FRICTION, while the chain and sprocket
                // method reads COEFF_OF_FRICTION. The key therefore differs by component.
                GenerateParameterRow("Coefficient Of Friction", m_omechcomp.getValue("COF_FRICTION"), "");

                GenerateParameterRow("Efficiency", m_omechcomp.getValue("EFFICIENCY"), "%");

                //Counterbalance Weight
                m_objUnitEntity.loadData(8);
                intUnitID = ((MSConveyor)m_omechcomp).getUnitID("COUNTERBALANCE_MASS");
                GenerateParameterRow("Counterbalance Mass", m_omechcomp.getValue("COUNTERBALANCE_MASS"), m_objUnitEntity.getUnitItem(intUnitID, 8).UnitName);

                m_objUnitEntity.loadData(27);
                intUnitID = ((MSConveyor)m_omechcomp).getUnitID("ORIENTATION");
                GenerateParameterRow("Conveyor Orientation", m_omechcomp.getValue("ORIENTATION"), m_objUnitEntity.getUnitItem(intUnitID, 27).UnitName);
            }
            catch (Exception ex)
            {
                // On failure, both fields are left null and the exception is rethrown wrapped in a
                // SizingException. The caller has to handle the error and cannot use m_omechcomp
                // or m_oLinearLoad afterwards.
                m_omechcomp = null;
                m_oLinearLoad = null;
                throw new sellaro.exception.SizingException(ex);
            }
        }

        /// <summary>
        /// Generates the print report for Chain_and_Sprocket component.
        /// </summary>
        private void doChainSprocket()
        {
            // The load cast again sits outside the try block, so a wrong load type is not wrapped
            // in the SizingException below.
            m_oLinearLoad = (LinearLoad)m_objLoad;

            try
            {
                m_objUnitEntity.loadData(1);
                // Each sprocket contributes a diameter row followed by its inertia row. The
                // category switches between those two rows, so each row reloads before its lookup.
                intUnitID = ((MSChainSprocket)m_omechcomp).getUnitID("DRSP_DIAMETER");
                GenerateParameterRow("Driver Sprocket Pitch Diameter", m_omechcomp.getValue("DRSP_DIAMETER"), m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName);

                m_objUnitEntity.loadData(11);
                intUnitID = ((MSChainSprocket)m_omechcomp).getUnitID("DRSP_INERTIA");
                if (hshInertiaDataToPrint.ContainsKey("INERTIA_CHAINSPROCKET_DRIVER"))
                    GenerateInertiaParameterRow("Driver Sprocket Pitch Inertia", m_omechcomp.getValue("DRSP_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
                else
                    GenerateParameterRow("Driver Sprocket Pitch Inertia", m_omechcomp.getValue("DRSP_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);

                m_objUnitEntity.loadData(1);
                intUnitID = ((MSChainSprocket)m_omechcomp).getUnitID("DNSP_DIAMETER");
                GenerateParameterRow("Driven Sprocket Pitch Diameter", m_omechcomp.getValue("DNSP_DIAMETER"), m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName);

                m_objUnitEntity.loadData(11);
                intUnitID = ((MSChainSprocket)m_omechcomp).getUnitID("DNSP_INERTIA");
                // The driven sprocket inertia has its own key, so it can print through a different
                // builder than the driver sprocket row above.
                if (hshInertiaDataToPrint.ContainsKey("INERTIA_CHAINSPROCKET_DRIVEN"))
                    GenerateInertiaParameterRow("Driven Sprocket Inertia", m_omechcomp.getValue("DNSP_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
                else
                    GenerateParameterRow("Driven Sprocket Inertia", m_omechcomp.getValue("DNSP_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);

                m_objUnitEntity.loadData(1);
                intUnitID = ((MSChainSprocket)m_omechcomp).getUnitID("IDLERSP_DIAMETER");
                GenerateParameterRow("Idler Sprocket Pitch Diameter", m_omechcomp.getValue("IDLERSP_DIAMETER"), m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName);

                m_objUnitEntity.loadData(11);
                intUnitID = ((MSChainSprocket)m_omechcomp).getUnitID("IDLERSP_INERTIA");
                if (hshInertiaDataToPrint.ContainsKey("INERTIA_CHAINSPROCKET_IDLER"))
                    GenerateInertiaParameterRow("Idler Sprocket Inertia", m_omechcomp.getValue("IDLERSP_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
                else
                    GenerateParameterRow("Idler Sprocket Inertia", m_omechcomp.getValue("IDLERSP_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);

                m_objUnitEntity.loadData(11);
                intUnitID = ((MSChainSprocket)m_omechcomp).getUnitID("COUPLING_INERTIA");
                if (hshInertiaDataToPrint.ContainsKey("INERTIA_CHAINSPROCKET_COUPLING"))
                    GenerateInertiaParameterRow("Coupling Inertia", m_omechcomp.getValue("COUPLING_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
                else
                    GenerateParameterRow("Coupling Inertia", m_omechcomp.getValue("COUPLING_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);

                // This load supplies the category for both Chain Mass and the Load Mass row after
                // it.
                m_objUnitEntity.loadData(8);
                intUnitID = ((MSChainSprocket)m_omechcomp).getUnitID("CHAIN_MASS");
                GenerateParameterRow("Chain Mass", m_omechcomp.getValue("CHAIN_MASS"), m_objUnitEntity.getUnitItem(intUnitID, 8).UnitName);

                // Load Mass comes from the linear load and reuses the category loaded for Chain
                // Mass, with no reload of its own.
                intUnitID = m_oLinearLoad.LoadParameters.LoadUnit;
                GenerateParameterRow("Load Mass", m_oLinearLoad.LoadParameters.getLoad(), m_objUnitEntity.getUnitItem(intUnitID, 8).UnitName);

                // The friction key here is COEFF_OF_FRICTION. The conveyor, leadscrew and rack
                // methods use COF_FRICTION instead.
                GenerateParameterRow("Coefficient Of Friction", m_omechcomp.getValue("COEFF_OF_FRICTION"), "");

                GenerateParameterRow("Efficiency", m_omechcomp.getValue("EFFICIENCY"), "%");

                //Counterbalance Weight
                m_objUnitEntity.loadData(8);
                intUnitID = ((MSChainSprocket)m_omechcomp).getUnitID("COUNTERBALANCE_MASS");
                GenerateParameterRow("Counterbalance Mass", m_omechcomp.getValue("COUNTERBALANCE_MASS"), m_objUnitEntity.getUnitItem(intUnitID, 8).UnitName);

                m_objUnitEntity.loadData(27);
                intUnitID = ((MSChainSprocket)m_omechcomp).getUnitID("ORIENTATION");
                GenerateParameterRow("Chain Orientation", m_omechcomp.getValue("ORIENTATION"), m_objUnitEntity.getUnitItem(intUnitID, 27).UnitName);
            }
            catch (Exception ex)
            {
                // Failure handling matches the conveyor: both fields are cleared and the exception
                // is rethrown wrapped in a SizingException.
                m_omechcomp = null;
                m_oLinearLoad = null;
                throw new sellaro.exception.SizingException(ex);
            }
        }

        /// <summary>
        /// Generates the print report for Rack_and_Pinion component.
        /// </summary>
        private void doRackPinion()
        {
            // The load cast sits outside the try block, so its failure skips the catch that resets
            // the fields below.
            m_oLinearLoad = (LinearLoad)m_objLoad;

            try
            {
                m_objUnitEntity.loadData(1);
                intUnitID = ((MSRackPinion)m_omechcomp).getUnitID("DIAMETER_PINION");
                GenerateParameterRow("Pinion Diameter", m_omechcomp.getValue("DIAMETER_PINION"), m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName);

                m_objUnitEntity.loadData(11);
                intUnitID = ((MSRackPinion)m_omechcomp).getUnitID("INERTIA_PINION");

                // The pinion inertia row checks INERTIA_RACKPINION, and the coupling row below
                // checks its own key.
                if (hshInertiaDataToPrint.ContainsKey("INERTIA_RACKPINION"))
                    GenerateInertiaParameterRow("Inertia", m_omechcomp.getValue("INERTIA_PINION"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
                else
                    GenerateParameterRow("Inertia", m_omechcomp.getValue("INERTIA_PINION"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);

                m_objUnitEntity.loadData(11);
                intUnitID = ((MSRackPinion)m_omechcomp).getUnitID("COUPLING_INERTIA");
                if (hshInertiaDataToPrint.ContainsKey("INERTIA_RACKPINION_COUPLING"))
                    GenerateInertiaParameterRow(" Coupling Inertia", m_omechcomp.getValue("COUPLING_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
                else
                    GenerateParameterRow(" Coupling Inertia", m_omechcomp.getValue("COUPLING_INERTIA"), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);

                m_objUnitEntity.loadData(8);
                intUnitID = ((MSRackPinion)m_omechcomp).getUnitID("RACK_MASS");
                GenerateParameterRow("Rack Mass", m_omechcomp.getValue("RACK_MASS"), m_objUnitEntity.getUnitItem(intUnitID, 8).UnitName);

                // Load Mass reuses the category loaded for Rack Mass, because no loadData call
                // precedes it.
                intUnitID = m_oLinearLoad.LoadParameters.LoadUnit;
                GenerateParameterRow("Load Mass", m_oLinearLoad.LoadParameters.getLoad(), m_objUnitEntity.getUnitItem(intUnitID, 8).UnitName);

                // Thrust is read from the linear load parameters after a fresh category load. The
                // leadscrew method instead reads LS_THRUST from the component.
                m_objUnitEntity.loadData(9);
                intUnitID = m_oLinearLoad.LoadParameters.ThrustUnit;
                GenerateParameterRow("Const Speed Thrust Force", m_oLinearLoad.LoadParameters.getThrust(), m_objUnitEntity.getUnitItem(intUnitID, 9).UnitName);

                GenerateParameterRow("Coeff Of Friction", m_omechcomp.getValue("COF_FRICTION"), "");

                GenerateParameterRow("Efficiency", m_omechcomp.getValue("EFFICIENCY"), "%");

                //Counterbalance Weight
                m_objUnitEntity.loadData(8);
                intUnitID = ((MSRackPinion)m_omechcomp).getUnitID("COUNTERBALANCE_MASS");
                GenerateParameterRow("Counterbalance Mass", m_omechcomp.getValue("COUNTERBALANCE_MASS"), m_objUnitEntity.getUnitItem(intUnitID, 8).UnitName);


                m_objUnitEntity.loadData(27);
                intUnitID = ((MSRackPinion)m_omechcomp).getUnitID("ORIENTATION");
                GenerateParameterRow("Rack Orientation", m_omechcomp.getValue("ORIENTATION"), m_objUnitEntity.getUnitItem(intUnitID, 27).UnitName);
            }
            catch (Exception ex)
            {
                // On failure, fresh component and load objects replace the fields and the
                // exception is not propagated. This matches the leadscrew and feed roll methods
                // rather than the conveyor.
                m_omechcomp = new mechanicalcomponent.MSRackPinion();
                m_oLinearLoad = new sellaro.sizing.LinearLoad();
            }
        }

        /// <summary>
        /// Generates the print report for User Defined Rotary Load Component.
        /// </summary>
        private void doUserDefinedRotaryLoad()
        {
            // The method works through a local alias of m_objRotaryLoad. The inertia and torque
            // rows need no cast, because getLoadParameters is called on RotaryLoad itself.
            RotaryLoad objRotaryLoads = m_objRotaryLoad;
            try
            {
                //Inertia
                m_objUnitEntity.loadData(11);
                // The inertia value and its unit id both come from the load parameters, read
                // through separate getLoadParameters calls.
                intUnitID = objRotaryLoads.getLoadParameters().InertiaUnit;
                if (hshInertiaDataToPrint.ContainsKey("INERTIA_ROTARYLOAD"))
                    GenerateInertiaParameterRow("Inertia", objRotaryLoads.getLoadParameters().getInertia(), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
                else
                    GenerateParameterRow("Inertia", objRotaryLoads.getLoadParameters().getInertia(), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);

                //Coupling Inertia
                m_objUnitEntity.loadData(11);
                // This requires the rotary load to be a UserDefinedRotaryLoad whose load
                // parameters are a VelledexRotaryLoadParameter. Otherwise the cast throws and the
                // remaining rows, including external torque, are skipped.
                intUnitID = ((VelledexRotaryLoadParameter)((sellaro.mechanicalcomponent.UserDefinedRotaryLoad)objRotaryLoads).getLoadParameters()).CouplingInertiaUnit;
                // The cast chain is repeated in each branch to read getCouplingInertia, and
                // INERTIA_ROTARY_COUPLING selects the builder.
                if (hshInertiaDataToPrint.ContainsKey("INERTIA_ROTARY_COUPLING"))
                    GenerateInertiaParameterRow("Coupling Inertia", ((VelledexRotaryLoadParameter)((sellaro.mechanicalcomponent.UserDefinedRotaryLoad)objRotaryLoads).getLoadParameters()).getCouplingInertia(), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
                else
                    GenerateParameterRow("Coupling Inertia", ((VelledexRotaryLoadParameter)((sellaro.mechanicalcomponent.UserDefinedRotaryLoad)objRotaryLoads).getLoadParameters()).getCouplingInertia(), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);

                //External Torque
                m_objUnitEntity.loadData(10);
                // External torque has no inertia variant. It always goes through
                // GenerateParameterRow with category 10.
                intUnitID = objRotaryLoads.getLoadParameters().TorqueUnit;
                GenerateParameterRow("External Torque", objRotaryLoads.getLoadParameters().getTorque(), m_objUnitEntity.getUnitItem(intUnitID, 10).UnitName);
            }
            catch (Exception ex)
            {
                // The exception is caught and not rethrown, and rows produced before it remain.
                objRotaryLoads = new RotaryLoad();
            }
            // Nulling the local only drops this method's reference. m_objRotaryLoad keeps the
            // object it held on entry, on both the normal and the exception path.
            objRotaryLoads = null;
        }

        /// <summary>
        /// Generates the print report for Rotary Table Component.
        /// </summary>
        private void doRotaryTable()
        {
            // The method uses the same local alias as the user-defined rotary method, so
            // m_objRotaryLoad is only read here.
            RotaryLoad objRotaryLoads = m_objRotaryLoad;

            try
            {
                //Inertia
                m_objUnitEntity.loadData(11);
                // Only the inertia row reads from the load parameters. Every later row casts the
                // load itself to MSRotaryTable. If the load is another RotaryLoad type, the
                // inertia row is produced and then the cast at the coupling row throws into the
                // catch.
                intUnitID = objRotaryLoads.getLoadParameters().InertiaUnit;
                if (hshInertiaDataToPrint.ContainsKey("INERTIA_ROTARY_TABLE"))
                    GenerateInertiaParameterRow("Inertia", objRotaryLoads.getLoadParameters().getInertia(), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
                else
                    GenerateParameterRow("Inertia", objRotaryLoads.getLoadParameters().getInertia(), m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);

                //Coupling Inertia
                m_objUnitEntity.loadData(11);
                // The coupling inertia, external torque, mass and radius of gyration rows each
                // recast objRotaryLoads to MSRotaryTable. Each reads a RotaryTable value property
                // together with its matching unit property. Quantity, the last row, is printed
                // without a unit.
                intUnitID = ((MSRotaryTable)objRotaryLoads).RotaryTableCouplingInertiaUnit;
                if (hshInertiaDataToPrint.ContainsKey("INERTIA_ROTARY_TABLE_COUPLING"))
                    GenerateInertiaParameterRow("Coupling Inertia", ((MSRotaryTable)objRotaryLoads).RotaryTableCouplingInertia, m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);
                else
                    GenerateParameterRow("Coupling Inertia", ((MSRotaryTable)objRotaryLoads).RotaryTableCouplingInertia, m_objUnitEntity.getUnitItem(intUnitID, 11).UnitName);

                //External Torque
                m_objUnitEntity.loadData(10);
                intUnitID = ((MSRotaryTable)objRotaryLoads).RotaryTableExternalTorqueUnit;
                GenerateParameterRow("External Torque", ((MSRotaryTable)objRotaryLoads).RotaryTableExternalTorque, m_objUnitEntity.getUnitItem(intUnitID, 10).UnitName);

                //Mass
                m_objUnitEntity.loadData(8);
                // Mass is resolved with category 8, the same number the linear methods use for
                // their mass rows.
                intUnitID = ((MSRotaryTable)objRotaryLoads).RotaryTableMassUnit;
                GenerateParameterRow("Mass", ((MSRotaryTable)objRotaryLoads).RotaryTableMass, m_objUnitEntity.getUnitItem(intUnitID, 8).UnitName);

                //Radius of Gyration
                m_objUnitEntity.loadData(1);
                // Radius of gyration uses category 1, the same number the linear methods pass for
                // diameter rows.
                intUnitID = ((MSRotaryTable)objRotaryLoads).RotaryTableRadiusOfGyrationUnit;
                GenerateParameterRow("Radius of Gyration", ((MSRotaryTable)objRotaryLoads).RotaryTableRadiusOfGyration, m_objUnitEntity.getUnitItem(intUnitID, 1).UnitName);

                //Quantity
                GenerateParameterRow("Quantity", ((MSRotaryTable)objRotaryLoads).RotaryTableQuantity, "");
            }
            catch (Exception ex)
            {
                // As in the user-defined rotary method, the exception is caught and not rethrown,
                // and rows built before it remain.
                objRotaryLoads = new RotaryLoad();
            }
            // Only the local reference is cleared. m_objRotaryLoad is unchanged by this method.
            objRotaryLoads = null;
        }
        #endregion
    }
}
