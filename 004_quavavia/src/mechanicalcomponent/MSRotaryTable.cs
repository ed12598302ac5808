/*
 * Models a rotary table load whose values live in the inherited m_objHashLoadParameters table,
 * keyed by the string constants below. initializeParameters registers five entries at zero in
 * default units, and the read-only properties read each value and unit id back out.
 * computeTotalInertia and computeFrictionTorque convert those values to SI with UnitConverter
 * before combining them, so they give zero-based results until the entries are filled in.
 */
using System;
using sellaro.sizing;
using sellaro.exception;
using sellaro.motionprofile;
using sellaro.units;

namespace quavavia.mechanicalcomponent
{
	[Serializable]
	public class MSRotaryTable : RotaryLoad
	{
		public const string COUPLING_INERTIA = "COUPLING_INERTIA";
		public const string EXTERNAL_TORQUE = "EXTERNAL_TORQUE";
		public const string MASS = "MASS";
		public const string RADIUS_OF_GYRATION = "RADIUS_OF_GYRATION";
		public const string QUANTITY = "QUANTITY";

		public override MotionProfile MotionProfile
		{
			set
			{
				base.MotionProfile = value;
			}
			
		}
		/// <summary>
		/// Each accessor casts a table entry to Parameter. A key absent from the table yields null,
		/// and the FloatValue or UnitID access then throws NullReferenceException. "INERTIA" is
		/// read here but not registered by this class's initializeParameters.
		/// </summary>
		public virtual float RotaryTableInertia
		{
			get
			{
				return ((Parameter) this.m_objHashLoadParameters["INERTIA"]).FloatValue;
			}
			
		}
		public virtual float RotaryTableCouplingInertia
		{
			get
			{
				return ((Parameter) this.m_objHashLoadParameters[COUPLING_INERTIA]).FloatValue;
			}
			
		}
		public virtual float RotaryTableExternalTorque
		{
			get
			{
				return ((Parameter) this.m_objHashLoadParameters[EXTERNAL_TORQUE]).FloatValue;
			}
			
		}
		public virtual float RotaryTableMass
		{
			get
			{
				return ((Parameter) this.m_objHashLoadParameters[MASS]).FloatValue;
			}
			
		}
		public virtual float RotaryTableRadiusOfGyration
		{
			get
			{
				return ((Parameter) this.m_objHashLoadParameters[RADIUS_OF_GYRATION]).FloatValue;
			}
			
		}
		/// <summary>
		/// Kept as a float like the others, but computeTotalInertia truncates it to int, so 2.9
		/// counts as 2.
		/// </summary>
		public virtual float RotaryTableQuantity
		{
			get
			{
				return ((Parameter) this.m_objHashLoadParameters[QUANTITY]).FloatValue;
			}
			
		}
		public virtual int RotaryTableInertiaUnit
		{
			get
			{
				return ((Parameter) this.m_objHashLoadParameters["INERTIA"]).UnitID;
			}
			
		}
		public virtual int RotaryTableCouplingInertiaUnit
		{
			get
			{
				return ((Parameter) this.m_objHashLoadParameters[COUPLING_INERTIA]).UnitID;
			}
			
		}
		public virtual int RotaryTableExternalTorqueUnit
		{
			get
			{
				return ((Parameter) this.m_objHashLoadParameters[EXTERNAL_TORQUE]).UnitID;
			}
			
		}
		public virtual int RotaryTableMassUnit
		{
			get
			{
				return ((Parameter) this.m_objHashLoadParameters[MASS]).UnitID;
			}
			
		}
		public virtual int RotaryTableRadiusOfGyrationUnit
		{
			get
			{
				return ((Parameter) this.m_objHashLoadParameters[RADIUS_OF_GYRATION]).UnitID;
			}
			
		}

		public override void  computeReflections()
		{
			base.computeReflections();
		}

		//<summary>Computes inertia in SI units</summary>
		public override float computeTotalInertia()
		{
			float inertiaInSI = 0.0f;
			float couplingInertiaSI = 0.0f;
			float massSI = 0.0f;
			float radiusSI = 0.0f;
			int quantity = 0;
			float totalInertiaOfSpindle = 0.0f;
			UnitConverter unitConverter = new UnitConverter();
			// Each value is converted with the same unit entity id its Parameter was created with
			// in initializeParameters, plus the unit id currently stored on it.
			inertiaInSI = unitConverter.ConvertToSI(RotaryTableInertia, 11, RotaryTableInertiaUnit);
			couplingInertiaSI = unitConverter.ConvertToSI(RotaryTableCouplingInertia, 11, RotaryTableCouplingInertiaUnit);
			massSI = unitConverter.ConvertToSI(RotaryTableMass, 8, RotaryTableMassUnit);
			radiusSI = unitConverter.ConvertToSI(RotaryTableRadiusOfGyration, 1, RotaryTableRadiusOfGyrationUnit);
			quantity = (int) RotaryTableQuantity;
			// The two direct inertias plus a point-mass term m·r²·n, e.g. 0.01 + 0.002 + 2 × 0.1 ×
			// 0.1 × 3 = 0.072. With the default quantity of 0 the mass term drops out.
			totalInertiaOfSpindle = inertiaInSI + couplingInertiaSI + massSI * radiusSI * radiusSI * quantity;
			return totalInertiaOfSpindle;
		}

		public override float computeFrictionTorque()
		{
			UnitConverter unitConverter = new UnitConverter();
			float frictionTorque = unitConverter.ConvertToSI(RotaryTableExternalTorque, 10, RotaryTableExternalTorqueUnit);
			// The sign of the average SI velocity sets the direction: a stored 5 gives 5 for
			// positive velocity, -5 for negative, and 0 when velocity is exactly zero.
			float vel = AverageVelocitySI;
			if (vel > 0.0)
				frictionTorque = +1 * frictionTorque;
			else if (vel < 0.0)
				frictionTorque = -1 * frictionTorque;
			else if (vel == 0.0)
				frictionTorque = 0f;
			return frictionTorque;
		}
		protected override void  initializeParameters()
		{
			base.initializeParameters();
			// The entity id given here must match the one the compute methods pass to ConvertToSI,
			// so change both together.
			Parameter inertiaParam = new Parameter(COUPLING_INERTIA, 2, "", 0.0f, UnitSelection.getDefaultUnitID(11), 11, false);
			Parameter externalTorqueParam = new Parameter(EXTERNAL_TORQUE, 2, "", 0.0f, UnitSelection.getDefaultUnitID(10), 10, false);
			Parameter massParam = new Parameter(MASS, 2, "", 0.0f, UnitSelection.getDefaultUnitID(8), 8, false);
			Parameter radiusOfGyrationParam = new Parameter(RADIUS_OF_GYRATION, 2, "", 0.0f, UnitSelection.getDefaultUnitID(1), 1, false);
			Parameter quantityParam = new Parameter(QUANTITY, 2, "", 0.0f, UnitSelection.getDefaultUnitID(999), 999, false);
			this.setParameter(COUPLING_INERTIA, inertiaParam);
			this.setParameter(EXTERNAL_TORQUE, externalTorqueParam);
			this.setParameter(MASS, massParam);
			this.setParameter(RADIUS_OF_GYRATION, radiusOfGyrationParam);
			this.setParameter(QUANTITY, quantityParam);
			inertiaParam = null;
			externalTorqueParam = null;
			massParam = null;
			radiusOfGyrationParam = null;
			quantityParam = null;
		}
	}
}
