/*
 * Turns a motion profile into per-segment torque figures for a rotary load. computeReflections
 * throws SizingException unless the inherited input-reflection flag and the motion profile are
 * set. It then walks the segments, fills one SI record per segment, stores the records in a
 * RotaryReflections and has that compute overall torques. The compute methods pass results through
 * the current segment, the current record and shared fields, so their order in the loop matters.
 * Load parameters come from setLoadParameters or, if it was never called, from the INERTIA and
 * LOSSES table entries.
 */
namespace sellaro.sizing
{
	using System;
	using MotionSegment = sellaro.motionprofile.MotionSegment;
	using MotionProfile = sellaro.motionprofile.MotionProfile;

	public class RotaryLoad:Load
	{
		public override int ParameterCount
		{
			get
			{
				// Reports the three parameters LOAD_TYPE, INERTIA and LOSSES only once input
				// reflections are set, and none before that.
				if (!bInputReflectionsSet)
				{
					return 0;
				}
				return 3;
			}
			
		}
		/// <summary>
		/// Start value only; both methods that read it first overwrite it from the segment.
		/// </summary>
		private float fJp = 100F;
		public override MotionProfile MotionProfile
		{
			set
			{
				m_objMotionProfile = value;
				bMotionProfileSet = true;
			}
			
		}
		
		public const System.String LOAD_TYPE = "LOAD_TYPE";
		public const System.String INERTIA = "INERTIA";
		public const System.String LOSSES = "LOSSES";
		private RotaryLoadParameter m_LoadParam;
		private SegmentRotaryReflections objRotaryReflections;
		private bool bSetParameters; // Used by some application
		
		protected internal MotionSegment m_objSegment;
		private float m_accTorque;
		protected internal float m_Inertia;
		protected internal float m_ThrustTorque;
		protected internal float m_peakThrustTorque;
		protected internal float m_rmsThrustTorque;
		private float m_rmsAccTorque;
		private float m_peakAccTorque;
		private float m_FricTorque;
		private float m_avVelocity;
		protected internal float m_LoadLossTorque;
		private float m_graTorque;
		
		/// <summary>
		/// Reads the current record, which after computeReflections holds the last segment. Before
		/// the first computeReflections the record is null and reading it throws
		/// NullReferenceException.
		/// </summary>
		virtual public float AverageVelocitySI
		{
			get
			{
				// stored in SI units.
				return objRotaryReflections.getSIValue(SegmentRotaryReflections.AVERAGE_VELOCITY);
			}
			
		}
		virtual public void  setLoadParameters(RotaryLoadParameter objParam)
		{
			m_LoadParam = objParam;
			
			// Builds three table entries from the given object under the same keys that
			// initializeParameters registers.
			Parameter loadParam = new Parameter(LOAD_TYPE, Parameter.PTYPE_PARAMETER, objParam.getloadType(), - 1F, Parameter.UNIT_INTEGER, - 1, true);
			Parameter InParam = new Parameter(INERTIA, Parameter.PTYPE_INPUT_REFLECTION, "", objParam.getInertia(), objParam.InertiaUnit, Parameter.UNIT_INERTIA, true);
			Parameter ThParam = new Parameter(LOSSES, Parameter.PTYPE_INPUT_REFLECTION, "", objParam.getTorque(), objParam.TorqueUnit, Parameter.UNIT_TORQUE, true);
			
			m_objHashLoadParameters[LOAD_TYPE] = loadParam;
			m_objHashLoadParameters[INERTIA] = InParam;
			m_objHashLoadParameters[LOSSES] = ThParam;
			
			loadParam = null;
			InParam = null;
			ThParam = null;
			
			bSetParameters = true; // This flag is used by an application to check if parameters can be read.
		}
		
		virtual public RotaryLoadParameter getLoadParameters()
		{
			// Implied that this is called after computeReflections
			if (bSetParameters)
			{
				// set by method setLoadParameters
				return m_LoadParam;
			}
			// else return only input reflections. 
			RotaryLoadParameter objParam = new RotaryLoadParameter();
			// Builds a new object on each call from the table's INERTIA and LOSSES values and
			// their units. Its peak and RMS fields stay at zero, and a missing entry throws
			// NullReferenceException here.
			objParam.setInertia(((Parameter) m_objHashLoadParameters[INERTIA]).FloatValue, ((Parameter) m_objHashLoadParameters[INERTIA]).UnitID);
			objParam.setTorque(((Parameter) m_objHashLoadParameters[LOSSES]).FloatValue, ((Parameter) m_objHashLoadParameters[LOSSES]).UnitID);
			
			return objParam;
		}
		
		public override void  computeReflections()
		{
			if (!bInputReflectionsSet)
				throw new sellaro.exception.SizingException("Please call setLoadParameters prior to computeReflections().");
			if (!bMotionProfileSet)
				throw new sellaro.exception.SizingException("Please call setMotionProfile prior to computeReflections().");
			
			int iNumSegments = 0;
			// With zero segments the output is an empty RotaryReflections and only computeTorques
			// runs on it.
			iNumSegments = m_objMotionProfile.Count;
			// pre allocate the array.
			m_outputReflections = new RotaryReflections(iNumSegments);
			for (int i = 0; i < iNumSegments; i++)
			{
				// get the segment
				m_objSegment = m_objMotionProfile.getSegment(i + 1);
				// A fresh record for each segment, filled in the order below. Velocities come
				// before the average, total inertia before acceleration torque, and friction
				// before load loss and run torque, because later calls read earlier values.
				objRotaryReflections = new SegmentRotaryReflections();
				objRotaryReflections.CurveType = m_objSegment.CurveType;
				objRotaryReflections.setSIValue(SegmentRotaryReflections.INITIAL_VELOCITY, computeInitialVelocity());
				objRotaryReflections.setSIValue(SegmentRotaryReflections.FINAL_VELOCITY, computeFinalVelocity());
				objRotaryReflections.setSIValue(SegmentRotaryReflections.DISPLACEMENT, computeDisplacement());
				objRotaryReflections.setSIValue(SegmentRotaryReflections.ACCELERATION, computeAcceleration());
				objRotaryReflections.setSIValue(SegmentRotaryReflections.TIME, computeTime());
				objRotaryReflections.setSIValue(SegmentRotaryReflections.AVERAGE_VELOCITY, computeAverageVelocity());
				objRotaryReflections.setSIValue(SegmentRotaryReflections.JERK_PERCENTAGE, m_objSegment.getSIValue(Segment.JERK_PERCENTAGE));
				objRotaryReflections.setSIValue(SegmentRotaryReflections.TOTAL_INERTIA, computeTotalInertia());
				// The thrust and acceleration torques fill fields that the peak and RMS totals
				// read, so they must run before computePeakTotalTorque and computeRMSTotalTorque.
				objRotaryReflections.setSIValue(SegmentRotaryReflections.THRUST_TORQUE, computeThrustTorque());
				objRotaryReflections.setSIValue(SegmentRotaryReflections.PEAK_THRUST_TORQUE, computePeakThrustTorque());
				objRotaryReflections.setSIValue(SegmentRotaryReflections.RMS_THRUST_TORQUE, computeRMSThrustTorque());
				objRotaryReflections.setSIValue(SegmentRotaryReflections.GRAVITATIONAL_TORQUE, computeGravitationalTorque());
				objRotaryReflections.setSIValue(SegmentRotaryReflections.FRICTION_TORQUE, computeFrictionTorque());
				objRotaryReflections.setSIValue(SegmentRotaryReflections.ACCELERATION_TORQUE, computeAccelerationTorque());
				objRotaryReflections.setSIValue(SegmentRotaryReflections.PEAK_ACCELERATION_TORQUE, computePeakAccelerationTorque());
				objRotaryReflections.setSIValue(SegmentRotaryReflections.RMS_ACCELERATION_TORQUE, computeRMSAccelerationTorque());
				objRotaryReflections.setSIValue(SegmentRotaryReflections.ACCELERATION_LOSS_TORQUE, computeAccelerationLossTorque());
				objRotaryReflections.setSIValue(SegmentRotaryReflections.LOAD_LOSS_TORQUE, computeLoadLossTorque());
				objRotaryReflections.setSIValue(SegmentRotaryReflections.PEAK_TOTAL_TORQUE, computePeakTotalTorque());
				objRotaryReflections.setSIValue(SegmentRotaryReflections.RMS_TOTAL_TORQUE, computeRMSTotalTorque());
				objRotaryReflections.setSIValue(SegmentRotaryReflections.RUN_TORQUE, computeRun_Torque(i));
				((RotaryReflections) m_outputReflections).setSegment(i, objRotaryReflections);
			}
			((RotaryReflections) m_outputReflections).computeTorques();
		}
		
		public virtual float computeInitialVelocity()
		{
			return m_objSegment.getSIValue(MotionSegment.INITIAL_VELOCITY);
		}
		
		public virtual float computeFinalVelocity()
		{
			
			return m_objSegment.getSIValue(MotionSegment.FINAL_VELOCITY);
		}
		
		public virtual float computeDisplacement()
		{
			return m_objSegment.getSIValue(MotionSegment.DISPLACEMENT);
		}
		
		public virtual float computeAcceleration()
		{
			return m_objSegment.getSIValue(MotionSegment.ACCELERATION);
		}
		
		public virtual float computeTime()
		{
			
			return m_objSegment.getSIValue(MotionSegment.TIME);
		}
		
		public virtual float computeAverageVelocity()
		{
			float iv = objRotaryReflections.getSIValue(SegmentRotaryReflections.INITIAL_VELOCITY);
			float fv = objRotaryReflections.getSIValue(SegmentRotaryReflections.FINAL_VELOCITY);
			// A straight mean of the record's start and end velocities, so 10 and 30 give 20; it
			// is kept in m_avVelocity to set the friction sign.
			m_avVelocity = (iv + fv) / 2;
			return m_avVelocity;
		}
		
		public virtual float computeTotalInertia()
		{
			float inLoad;
			
			// The segment load is cast directly: a load of another LoadParameters type throws
			// InvalidCastException, and a missing one counts as zero inertia.
			RotaryLoadParameter loadParam = (RotaryLoadParameter) m_objSegment.Load;
			
			if (loadParam == null)
				inLoad = 0;
			else
				inLoad = loadParam.SIInertia;
			
			// Adds this load's own inertia; for example segment 0.5 plus load 1.5 gives 2.0 in SI
			// units.
			m_Inertia = inLoad + getLoadParameters().SIInertia;
			
			return m_Inertia;
		}
		
		/// <summary>
		/// Each thrust figure is kept in a field as well as returned, for the total torque sums
		/// below.
		/// </summary>
		public virtual float computeThrustTorque()
		{
			// Only the segment load can be null.
			if (m_objSegment.Load != null)
			{
				m_ThrustTorque = ((RotaryLoadParameter) m_objSegment.Load).SITorque;
			}
			else
				m_ThrustTorque = 0; // No thrust specified
			
			return m_ThrustTorque;
		}

		public virtual float computePeakThrustTorque()
		{
			// Only the segment load can be null.
			if (m_objSegment.Load != null)
			{
				m_peakThrustTorque = ((RotaryLoadParameter) m_objSegment.Load).PeakSITorque;
			}
			else
				m_peakThrustTorque = 0; // No thrust specified
			
			return m_peakThrustTorque;
		}

		public virtual float computeRMSThrustTorque()
		{
			// Only the segment load can be null.
			if (m_objSegment.Load != null)
            {
                m_rmsThrustTorque = ((RotaryLoadParameter) m_objSegment.Load).RMSSITorque;
			}
			else
				m_rmsThrustTorque = 0; // No thrust specified
			
			return m_rmsThrustTorque;
		}
		
		public virtual float computeGravitationalTorque()
		{
			m_graTorque = 0; // Always need to assume angle is '0'
			return m_graTorque;
		}
		
		public virtual float computeFrictionTorque()
		{
			// This loss is always constant throughout the motion profile.
			RotaryLoadParameter objParams = getLoadParameters();
			if (objParams != null)
				m_FricTorque = objParams.SITorque;
			else
				m_FricTorque = 0;
			
			// Friction takes this load's torque as its size and the average velocity's sign:
			// torque 2 with average velocity -3 gives -2, and with 0 gives 0. A NaN velocity
			// matches no branch and leaves the torque positive.
			if (m_avVelocity > 0)
				m_FricTorque *= 1;
			else if (m_avVelocity < 0)
				m_FricTorque *= - 1;
			else if (m_avVelocity == 0)
				m_FricTorque = 0;
			return m_FricTorque;
		}
		
		public virtual float computeAccelerationTorque()
		{
			float inertia = objRotaryReflections.getSIValue(SegmentRotaryReflections.TOTAL_INERTIA);
			// Uses the total inertia already in the record, so 0.02 times acceleration 100 gives
			// 2. The peak and RMS methods scale this field, so they must run after it.
			m_accTorque = inertia * computeAcceleration();
			return m_accTorque;
		}
		
		public virtual float computePeakAccelerationTorque()
		{
			fJp = m_objSegment.getSIValue(MotionSegment.JERK_PERCENTAGE);
			// Turns the jerk percentage into a fraction over 200. A jerk of 50 gives 0.25 and a
			// peak factor of 1 / (1 - 0.25), about 1.333, while 0 gives factor 1. A jerk of 200
			// divides by zero and gives infinity in float arithmetic.
			fJp /= 200;
			float fVal = 1 / (1 - fJp);
			m_peakAccTorque = m_accTorque * fVal;
			return m_peakAccTorque;
		}
		
		public virtual float computeRMSAccelerationTorque()
		{
			fJp = m_objSegment.getSIValue(MotionSegment.JERK_PERCENTAGE);
			fJp /= 200;
			// The RMS factor adds sqrt((3 - 4j) / 3). A jerk of 50 gives j = 0.25 and 1.333 *
			// 0.8165, about 1.089; a jerk of 100 gives 2 * 0.577, about 1.155. Above a jerk of 150
			// the root is of a negative number and the result is NaN.
			float fVal = 1 / (1 - fJp) * (float) (System.Math.Sqrt((3 - 4 * fJp) / 3));
			m_rmsAccTorque = m_accTorque * fVal;
			return m_rmsAccTorque;
		}
		
		public virtual float computeAccelerationLossTorque()
		{
			// We will not be implementing this source of torque loss
			return 0;
		}
		
		public virtual float computeLoadLossTorque()
		{
			// Copies the friction torque from the record, so computeFrictionTorque must run first.
			m_LoadLossTorque = objRotaryReflections.getSIValue(SegmentRotaryReflections.FRICTION_TORQUE);
			return m_LoadLossTorque;
		}
		
		public virtual float computePeakTotalTorque()
		{
			// For example, peak thrust 1, load loss 0.5, peak acceleration torque 2.667 and
			// gravitational 0 give 4.167.
			float value = m_peakThrustTorque + m_LoadLossTorque + m_peakAccTorque + m_graTorque;
			
			return value;
		}
		
		public virtual float computeRMSTotalTorque()
		{
			float value = m_rmsThrustTorque + m_LoadLossTorque + m_rmsAccTorque + m_graTorque;
			return value;
		}
		
		virtual protected internal float computeRun_Torque(int index)
		{
			float value = 0;
			// Run torque leaves out acceleration and adds RMS thrust, friction and gravitational
			// torque, for example 1 + 0.5 + 0 = 1.5.
			float thrust = m_rmsThrustTorque;
			float friction = objRotaryReflections.getSIValue(SegmentRotaryReflections.FRICTION_TORQUE);
			float gravitational = m_graTorque;
			
			value = thrust + friction + gravitational;
			return value;
		}
		
		protected internal override void  initializeParameters()
		{
			// Default table entries: inertia and losses start at 0 in the default units, under the
			// keys that getLoadParameters reads back.
			Parameter loadParam1 = new Parameter(LOAD_TYPE, Parameter.PTYPE_PARAMETER, "RotaryLoad", - 1F, Parameter.UNIT_INTEGER, 1, true);
			Parameter InParam = new Parameter(INERTIA, Parameter.PTYPE_INPUT_REFLECTION, "", 0F, sellaro.units.UnitSelection.getDefaultUnitID(Parameter.UNIT_INERTIA), Parameter.UNIT_INERTIA, false);
			Parameter ThParam = new Parameter(LOSSES, Parameter.PTYPE_INPUT_REFLECTION, "", 0F, sellaro.units.UnitSelection.getDefaultUnitID(Parameter.UNIT_TORQUE), Parameter.UNIT_TORQUE, false);
			
			setParameter(LOAD_TYPE, loadParam1);
			setParameter(INERTIA, InParam);
			setParameter(LOSSES, ThParam);
			
			loadParam1 = null;
			InParam = null;
			ThParam = null;
		}
		
		public RotaryLoad()
		{
		}
	}
}
