using System;
using static sellaro.units.UnitSelection;
namespace sellaro.mechanicalcomponent
{
	
	
	/// <summary>
	/// A UserDefinedRotaryLoad is an inertia component that has been selected from within SmartSizer specifically for that application. This load
	/// is like the PreDefinedLoad as it has defined attributes except that the attributes are not saved to the database. This is not yet in            
	/// service, but part of the continous evolution of the product
	/// </summary>
	public class UserDefinedRotaryLoad:sellaro.sizing.RotaryLoad
	{
		/// <summary>The motion profile to be used by the rotary load</summary>
		override public sellaro.motionprofile.MotionProfile MotionProfile
		{
			set
			{
				base.MotionProfile = value;
			}
			
		}
		/// <summary>
		/// The attribute name used to store the coupling inertia of this load
		/// </summary>
		public const System.String COUPLING_INERTIA = "INERTIA_COUPLING";
		
		/// <summary>A string representing a constant used in load parameters</summary>
		public const System.String OPPOSING_FORCE = "FORCE_OPPOSING";
		
		/// <summary>A string representing a constant used in load parameters</summary>
		public const System.String DIAMETER_OPPOSING_FORCE = "DIA_OPP_FRC";

		
		
		/// <summary>
		/// Read's in a RotaryLoadParameterobject containing the required parameters and initalizes the proper fields of the Load
		/// <A>PreCondition</A>Load has a valid RotaryLoadpParameter object.
		/// <A>PostCondition</A>The load has the parameters set.
		/// </summary>
		/// <param name="objParam">: RotaryLoadParameter containing the load parameters</param>
		public virtual void  setLoadParameters(sellaro.sizing.VelledexRotaryLoadParameter objParam)
		{
			base.setLoadParameters(objParam);
			// The three added parameters are stored with the units supplied by the caller.
			// Opposing force is filed under the moment entity.
			sellaro.sizing.Parameter objCouplingInertia = new sellaro.sizing.Parameter(COUPLING_INERTIA, FLOAT_TYPE, "", objParam.getCouplingInertia(), objParam.CouplingInertiaUnit, INERTIA_ENTITY, true);
			sellaro.sizing.Parameter objOpposingForce = new sellaro.sizing.Parameter(OPPOSING_FORCE, FLOAT_TYPE, "", objParam.getOpposingForce(), objParam.ForceUnit, MOMENT_ENTITY, true);
			sellaro.sizing.Parameter objDiameter = new sellaro.sizing.Parameter(DIAMETER_OPPOSING_FORCE, FLOAT_TYPE, "", objParam.getDiameter(), objParam.DiameterUnit, LENGTH_ENTITY, true);
			
			
			m_objHashLoadParameters[COUPLING_INERTIA] = objCouplingInertia;
			m_objHashLoadParameters[OPPOSING_FORCE] = objOpposingForce;
			m_objHashLoadParameters[DIAMETER_OPPOSING_FORCE] = objDiameter;
			
			objCouplingInertia = null;
			objOpposingForce = null;
			objDiameter = null;
		}
		
		/// <summary>
		/// A method for returning a RotaryloadParameters object filled in .
		/// <A>PreCondition</A>Load has a validObject
		/// <A>PostCondition</A>Returns a RotaryLoadParameters object filled with the appropriate objects.
		/// </summary>
		/// <returns>RotaryLoadParamaters object representing the Load class.</returns>
		public override sellaro.sizing.RotaryLoadParameter getLoadParameters()
		{
			sellaro.sizing.VelledexRotaryLoadParameter objRotaryParam = new sellaro.sizing.VelledexRotaryLoadParameter();
			objRotaryParam.setInertia(((sellaro.sizing.Parameter) m_objHashLoadParameters[INERTIA]).FloatValue, ((sellaro.sizing.Parameter) m_objHashLoadParameters[INERTIA]).UnitID);
			objRotaryParam.setTorque(((sellaro.sizing.Parameter) m_objHashLoadParameters[LOSSES]).FloatValue, ((sellaro.sizing.Parameter) m_objHashLoadParameters[LOSSES]).UnitID);
			objRotaryParam.setCouplingInertia(((sellaro.sizing.Parameter) m_objHashLoadParameters[COUPLING_INERTIA]).FloatValue, ((sellaro.sizing.Parameter) m_objHashLoadParameters[COUPLING_INERTIA]).UnitID);
			objRotaryParam.setOpposingForce(((sellaro.sizing.Parameter) m_objHashLoadParameters[OPPOSING_FORCE]).FloatValue, ((sellaro.sizing.Parameter) m_objHashLoadParameters[OPPOSING_FORCE]).UnitID);
			objRotaryParam.setDiameter(((sellaro.sizing.Parameter) m_objHashLoadParameters[DIAMETER_OPPOSING_FORCE]).FloatValue, ((sellaro.sizing.Parameter) m_objHashLoadParameters[DIAMETER_OPPOSING_FORCE]).UnitID);
			return objRotaryParam;
		}
		
		/// <summary>
		/// A  for backward compatibility.Depreceated and not to be used going forward.
		/// </summary>
		public override void  computeReflections()
		{
			base.computeReflections();
		}
		
		/// <summary>
		/// A method which allows the inertia of a load to be computed. This will include the additions of inertias as obtained from user defined inputs.
		/// </summary>
		/// <returns>A floating point number representing the Inertia of the load. (Only in SI and referenced to motor.)</returns>
		public override float computeTotalInertia()
		{
			float fltReturn;
			sellaro.sizing.RotaryLoadParameter objLoadParameter = (sellaro.sizing.RotaryLoadParameter) m_objSegment.Load;
			if (objLoadParameter == null)
			{
				fltReturn = 0;
			}
			else
			{
				fltReturn = objLoadParameter.SIInertia;
			}
			// getLoadParameters is called twice here, building two parameter objects.
			m_Inertia = (fltReturn + (getLoadParameters().SIInertia) + (((sellaro.sizing.VelledexRotaryLoadParameter) getLoadParameters()).SICouplingInertia));
			return m_Inertia;
		}
		
		/// <summary>
		/// A method which allows the calculation for the Thrust Torque based on Load Type. Refer to the object model.
		/// </summary>
		/// <returns>Thrust Torque on the basis of user defined Load in SI.</returns>
		public override float computeThrustTorque()
		{
			sellaro.sizing.RotaryLoadParameter objLoad = (sellaro.sizing.RotaryLoadParameter) m_objSegment.Load;
			if (objLoad != null)
			{
				m_ThrustTorque = objLoad.SITorque;
			}
			else
			{
				m_ThrustTorque = 0;
			}
			sellaro.sizing.VelledexRotaryLoadParameter param = (sellaro.sizing.VelledexRotaryLoadParameter) getLoadParameters();
			m_ThrustTorque += ((param.SIOpposingForce) * ((param.SIDiameter) / 2));
			return m_ThrustTorque;
		}

		/// <summary>
		/// A method to intialize all the inertia parameters.
		/// </summary>
		override protected internal void  initializeParameters()
		{
			
			// Base parameters go in first; the three extras then start at zero with the default
			// unit of their entity.
			base.initializeParameters();
			// The defaults come from entity ids 11 and 1 as written, while the stored entities are
			// INERTIA_ENTITY and LENGTH_ENTITY.
			sellaro.sizing.Parameter objCouplingInertia = new sellaro.sizing.Parameter(COUPLING_INERTIA, FLOAT_TYPE, "", 0.0F, sellaro.units.UnitSelection.getDefaultUnitID(11), INERTIA_ENTITY, false);
			sellaro.sizing.Parameter objOpposingForce = new sellaro.sizing.Parameter(OPPOSING_FORCE, FLOAT_TYPE, "", 0.0F, sellaro.units.UnitSelection.getDefaultUnitID(MOMENT_ENTITY), MOMENT_ENTITY, false);
			sellaro.sizing.Parameter objDiameter = new sellaro.sizing.Parameter(DIAMETER_OPPOSING_FORCE, FLOAT_TYPE, "", 0.0F, sellaro.units.UnitSelection.getDefaultUnitID(1), LENGTH_ENTITY, false);
			
			
			setParameter(COUPLING_INERTIA, objCouplingInertia);
			setParameter(OPPOSING_FORCE, objOpposingForce);
			setParameter(DIAMETER_OPPOSING_FORCE, objDiameter);
			
			objCouplingInertia = null;
			objOpposingForce = null;
			objDiameter = null;
		}
	}
}
