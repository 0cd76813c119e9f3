/*
 * Only attaches the EntityName attribute, set to moistmeasure_steamsaturation, to
 * MoistMeasureSteamSaturationBase.
 */
using ValbeTra.Models.Attributes;
using System.ComponentModel.DataAnnotations;

namespace ValbeTra.Models.v1.MoistMeasureSteamSaturation.RequestModels
{
    [EntityName("moistmeasure_steamsaturation")]
    public class MoistMeasureSteamSaturationGraph : MoistMeasureSteamSaturationBase
    {
    }
}
