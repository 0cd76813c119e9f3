/*
 * Empty subclass of VehicleBase, tagged with the entity name vehicle.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.Vehicle.RequestModels
{
    [EntityName("vehicle")]
    public class VehicleGraph : VehicleBase
    {
    }
}
