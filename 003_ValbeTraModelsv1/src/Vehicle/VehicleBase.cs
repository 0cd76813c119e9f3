/*
 * Holds one vehicle: identity and description, ownership links (Salesman, Company, Office and
 * three projects), odometer, GPS unit and latest position readings, service intervals and an
 * optional image. All members are plain auto-properties, so position, timestamp and sensor fields
 * change only when a caller sets them.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.Vehicle
{
    public class VehicleBase
    {
        public int Id { get; set; }
        public string Name { get; set; }
        public string LicensePlate { get; set; }
        public string Brand { get; set; }
        public string Model { get; set; }
        public string ModelYear { get; set; }
        public int? Seats { get; set; }
        public string Color { get; set; }
        public int? FuelType { get; set; }
        public int? Hook { get; set; }
        public int? Type { get; set; }
        public int? Status { get; set; }
        public int? Category { get; set; }
        public int? Salesman { get; set; }
        public int? Company { get; set; }
        public int? Office { get; set; }
        public int? Deleted { get; set; }
        public string Icon { get; set; }
        public string Description { get; set; }
        public string Comment { get; set; }
        // odometer id
        public int? OdometerId { get; set; }
        /// <summary>
        /// The reading is a string, kept separate from the numeric OdometerId above.
        /// </summary>
        public string Odometer { get; set; }

        /// <summary>
        /// Acquired and the GPS install fields are strings, unlike Created and Modified, so no
        /// format is enforced.
        /// </summary>
        public string Acquired { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        public string GPSInstaller { get; set; }
        public string GPSInstalled { get; set; }
        public string GPSPlacing { get; set; }
        public int? GPSunit { get; set; }
        /// <summary>
        /// Position uses decimal for latitude, longitude, heading and speed, and these are set
        /// independently of Timestamp and Received.
        /// </summary>
        public decimal? Latitude { get; set; }
        public decimal? Longitude { get; set; }
        public DateTime? Timestamp { get; set; }
        public decimal? Heading { get; set; }
        public decimal? Speed { get; set; }
        public int? Flags { get; set; }
        public DateTime? Received { get; set; }
        public int? Satellites { get; set; }
        public int? GSMSignal { get; set; }
        public int? Voltage { get; set; }
        public int? GPSCategoryButton { get; set; }
        public string Extension { get; set; }
        /// <summary>
        /// Raw image bytes. ImageContentType carries the matching type and is set separately.
        /// </summary>
        public byte[] Image { get; set; }
        public string ImageContentType { get; set; }
        public int? ServiceIntervalKm { get; set; }
        public int? ServiceIntervalMonths { get; set; }
        public decimal? Temperature { get; set; }
        /// <summary>
        /// Kept apart from the Flags field above; both are plain ints.
        /// </summary>
        public int? VehicleFlags { get; set; }
        public int? Project0 { get; set; }
        public int? Project1 { get; set; }
        public int? Project2 { get; set; }
    }
}
