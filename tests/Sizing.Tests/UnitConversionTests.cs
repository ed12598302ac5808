using sellaro.exception;
using sellaro.units;
using Xunit;

namespace Sizing.Tests
{
	// Ids from xmlUnits/allUnits.xml: length 1 (1 m, 2 mm, 4 in), mass 8 (1 kg, 4 lb),
	// torque 10 (1 lb-in, 3 N-m), inertia 11 (6 lb-in-s^2, 8 kg-m^2).
	public class UnitConversionTests
	{
		[Fact]
		public void ImperialValues_GoToSIAndBack()
		{
			UnitConverter c = new UnitConverter();
			// 10 in = 0.254 m, and back
			Assert.Equal(0.254, c.ConvertToSI(10, UnitEntity.LINEAR_DISTANCE, 4), 5);
			Assert.Equal(10, c.ConvertFromSI(0.254f, UnitEntity.LINEAR_DISTANCE, 4), 4);
			// 1 lb = 0.453592 kg; 1 lb-in = 0.112985 N·m; 1 lb-in-s² = 0.112985 kg·m²
			Assert.Equal(0.453592, c.ConvertUnit(1, UnitEntity.MASS, 4, UnitEntity.MASS, 1), 5);
			Assert.Equal(0.112985, c.ConvertToSI(1, UnitEntity.TORQUE, 1), 5);
			Assert.Equal(0.112985, c.ConvertToSI(1, UnitEntity.INERTIA, 6), 5);
			// 250 mm = 9.84252 in between two non-SI units
			Assert.Equal(9.84252, c.ConvertUnit(250, UnitEntity.LINEAR_DISTANCE, 2, UnitEntity.LINEAR_DISTANCE, 4), 4);
			// Values with no unit pass through.
			Assert.Equal(85, c.ConvertToSI(85, UnitEntity.NO_UNIT, 1));

			// UnitSelection's default for each entity is its SI unit, as the results page names it.
			Assert.Equal(3, UnitSelection.getDefaultUnitID(UnitEntity.TORQUE));
			Assert.Equal(8, UnitSelection.getDefaultUnitID(UnitEntity.INERTIA));
			UnitEntity e = new UnitEntity();
			e.loadData(UnitEntity.TORQUE);
			Assert.Equal("N-m", e.getUnitItem(UnitSelection.getDefaultUnitID(UnitEntity.TORQUE), UnitEntity.TORQUE).UnitName);
		}

		[Fact]
		public void UnknownUnitOrEntity_IsRejectedWithAnError()
		{
			UnitConverter c = new UnitConverter();
			Assert.Throws<DataException>(() => c.ConvertToSI(1, UnitEntity.LINEAR_DISTANCE, 9));
			Assert.Throws<DataException>(() => c.ConvertFromSI(1, 77, 1));
			Assert.Throws<DataException>(() => c.ConvertUnit(1, UnitEntity.LINEAR_DISTANCE, 1, UnitEntity.MASS, 1));
			Assert.Throws<DataException>(() => new UnitEntity().loadData(77));
			UnitEntity e = new UnitEntity();
			e.loadData(UnitEntity.MASS);
			Assert.Throws<CollectionException>(() => e.getUnitItem(9, UnitEntity.MASS));
		}
	}
}
