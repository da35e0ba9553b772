// Stands in for Google's geocoding and distance services that the store's web API asks: a place
// is read from what the request holds ("latitude,longitude", or an address whose zip code is in
// the seed file's zip list), and a distance is worked out from two places' coordinates.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace storeApi
{
    public class mapService
    {
        private const double earthRadiusMiles = 3958.8;
        private List<zipCoordinate> listZipCoordinate;

        public mapService(List<zipCoordinate> initListZipCoordinate)
        {
            listZipCoordinate = initListZipCoordinate;
        }

        // Nothing when the address holds neither coordinates nor a known zip code.
        public zipCoordinate findPlace(string initAddress)
        {
            Match tempCoordinates = Regex.Match(initAddress, @"^\s*(-?\d+(\.\d+)?)\s*,\s*(-?\d+(\.\d+)?)\s*$");
            if (tempCoordinates.Success)
            {
                return new zipCoordinate { latitude = double.Parse(tempCoordinates.Groups[1].Value), longitude = double.Parse(tempCoordinates.Groups[3].Value) };
            }
            Match tempZip = Regex.Matches(initAddress, @"\b\d{5}\b").Cast<Match>().LastOrDefault();
            return tempZip == null ? null : listZipCoordinate.FirstOrDefault(x => x.zip == tempZip.Value);
        }

        public zipCoordinate findNearest(double initLatitude, double initLongitude)
        {
            zipCoordinate tempPlace = new zipCoordinate { latitude = initLatitude, longitude = initLongitude };
            return listZipCoordinate.OrderBy(x => getDistanceMiles(tempPlace, x)).FirstOrDefault();
        }

        // Great-circle distance (haversine).
        public static double getDistanceMiles(zipCoordinate initFrom, zipCoordinate initTo)
        {
            double tempLatitude = toRadian(initTo.latitude - initFrom.latitude);
            double tempLongitude = toRadian(initTo.longitude - initFrom.longitude);
            double tempA = Math.Pow(Math.Sin(tempLatitude / 2), 2)
                + Math.Cos(toRadian(initFrom.latitude)) * Math.Cos(toRadian(initTo.latitude)) * Math.Pow(Math.Sin(tempLongitude / 2), 2);
            return earthRadiusMiles * 2 * Math.Atan2(Math.Sqrt(tempA), Math.Sqrt(1 - tempA));
        }

        private static double toRadian(double initDegree)
        {
            return initDegree * Math.PI / 180;
        }
    }
}
