''' <summary>
''' Looks up R434A properties in a built-in table of whole-degree rows from -25 to 70 and writes
''' them, converted, into the Aridata passed by reference, for a condenser (HeatOrCool = 2) or an
''' evaporator (any other value). The single method fills the table, picks rows by CInt(TE) + 26,
''' and in the condenser also by TU and TE + 5, then cuts fixed-width fields out of each row with
''' Mid and Val. Both paths derive a design pressure PreMax from a row's third column and walk up
''' the table to the highest whole degree whose pressure stays below it, stored as TempMax.
''' Out-of-range temperatures or a PreMax above 34 set ErCode and ErMesg and zero the results;
''' PressFreon, PsPrj and TsPrj are set alongside the ARI fields.
''' </summary>
Public Class FREON_R434A

    Public Shared Sub R434A_ThermCaract(ByRef ARI As Aridata)
        Dim PFS0, PFL0, PSF0, TempSat1, TempSat2 As Single
        Dim TSF0, rr4, r8, rr13 As Single
        Dim TempSat3, TempSat4, TempSat5, TempSat6, TempSat7 As Single
        Dim Temps9, Temps10 As Single, TeStr As String

        ' The array has slots 0 to 150, but only slots 1 to 96 get rows; slot n holds temperature
        ' n - 26, so -25 is slot 1, 0 is slot 26 and 70 is slot 96, and every lookup adds 26 to a
        ' whole temperature.
        Dim freon_table(150) As String, rr3 As Single, Temps1, Temps2, Temps3, Temps5, StepTPres As String


        ' Rows are fixed-width text: a 5-character temperature, then 15 comma-separated values at
        ' fixed offsets, so Mid can cut them out by position; the code reads the temperature at 1
        ' and values at 15, 23, 31, 40, 48, 72, 80, 88, 104, 113 and 121, and never the ones at 7,
        ' 56, 64 or 96.
        freon_table(1) = "-25  " & _
                         ",0.2413, 0.2191, 1296.3, 12.134 , 167.37, 343.94, 0.8758, 1.5916, 1.2654, 0.8295, 85.631, 11.231, 291.83 , 10.800, 2.4"

        freon_table(2) = "-24  " & _
                         ",0.2509, 0.2282, 1292.9, 12.617 , 168.64, 344.53, 0.8809, 1.5909, 1.2680, 0.8336, 85.188, 11.316, 287.23 , 10.848, 2.4"

        freon_table(3) = "-23  " & _
                         ",0.2609, 0.2376, 1289.4, 13.115 , 169.91, 345.11, 0.8859, 1.5903, 1.2706, 0.8376, 84.745, 11.400, 282.72 , 10.897, 2.4"

        freon_table(4) = "-22  " & _
                         ",0.2711, 0.2473, 1286.0, 13.629 , 171.19, 345.69, 0.8910, 1.5898, 1.2733, 0.8418, 84.304, 11.485, 278.30 , 10.945, 2.4"

        freon_table(5) = "-21  " & _
                         ",0.2816, 0.2573, 1282.5, 14.158 , 172.47, 346.27, 0.8960, 1.5892, 1.2761, 0.8459, 83.864, 11.571, 273.97 , 10.994, 2.4"

        freon_table(6) = "-20  " & _
                         ",0.2925, 0.2676, 1279.0, 14.703 , 173.75, 346.85, 0.9011, 1.5887, 1.2789, 0.8502, 83.425, 11.656, 269.73 , 11.043, 2.3"

        freon_table(7) = "-19  " & _
                         ",0.3036, 0.2782, 1275.5, 15.265 , 175.03, 347.42, 0.9061, 1.5881, 1.2817, 0.8544, 82.987, 11.742, 265.57 , 11.092, 2.3"

        freon_table(8) = "-18  " & _
                         ",0.3151, 0.2892, 1272.0, 15.843 , 176.31, 347.99, 0.9111, 1.5876, 1.2846, 0.8588, 82.551, 11.828, 261.50 , 11.141, 2.3"

        freon_table(9) = "-17  " & _
                         ",0.3269, 0.3005, 1268.5, 16.439 , 177.60, 348.56, 0.9161, 1.5871, 1.2875, 0.8631, 82.115, 11.914, 257.51 , 11.190, 2.3"

        freon_table(10) = "-16  " & _
                          ",0.3391, 0.3120, 1264.9, 17.052 , 178.90, 349.13, 0.9211, 1.5866, 1.2905, 0.8675, 81.681, 12.001, 253.60 , 11.240, 2.3"

        freon_table(11) = "-15  " & _
                          ",0.3516, 0.3240, 1261.3, 17.683 , 180.19, 349.70, 0.9261, 1.5862, 1.2935, 0.8720, 81.248, 12.088, 249.77 , 11.289, 2.2"

        freon_table(12) = "-14  " & _
                          ",0.3644, 0.3363, 1257.8, 18.333 , 181.49, 350.26, 0.9311, 1.5857, 1.2966, 0.8765, 80.816, 12.175, 246.01 , 11.338, 2.2"

        freon_table(13) = "-13  " & _
                          ",0.3776, 0.3489, 1254.1, 19.002 , 182.79, 350.82, 0.9360, 1.5853, 1.2997, 0.8811, 80.386, 12.263, 242.32 , 11.388, 2.2"

        freon_table(14) = "-12  " & _
                          ",0.3911, 0.3619, 1250.5, 19.690 , 184.09, 351.38, 0.9410, 1.5848, 1.3029, 0.8858, 79.956, 12.351, 238.70 , 11.438, 2.1"

        freon_table(15) = "-11  " & _
                          ",0.4051, 0.3752, 1246.9, 20.397 , 185.40, 351.94, 0.9459, 1.5844, 1.3061, 0.8905, 79.528, 12.439, 235.15 , 11.487, 2.1"

        freon_table(16) = "-10  " & _
                          ",0.4193, 0.3889, 1243.2, 21.125 , 186.71, 352.49, 0.9509, 1.5840, 1.3094, 0.8952, 79.101, 12.527, 231.67 , 11.537, 2.1"

        freon_table(17) = "-9   " & _
                          ",0.4340, 0.4030, 1239.5, 21.874 , 188.02, 353.04, 0.9558, 1.5836, 1.3128, 0.9000, 78.675, 12.616, 228.25 , 11.587, 2.1"

        freon_table(18) = "-8   " & _
                          ",0.4490, 0.4175, 1235.8, 22.644 , 189.34, 353.59, 0.9608, 1.5832, 1.3162, 0.9049, 78.250, 12.706, 224.90 , 11.637, 2.1"

        freon_table(19) = "-7   " & _
                          ",0.4645, 0.4324, 1232.1, 23.435 , 190.66, 354.14, 0.9657, 1.5828, 1.3197, 0.9099, 77.826, 12.795, 221.61 , 11.687, 2.1"

        freon_table(20) = "-6   " & _
                          ",0.4803, 0.4476, 1228.3, 24.249 , 191.98, 354.68, 0.9706, 1.5825, 1.3233, 0.9149, 77.403, 12.886, 218.37 , 11.737, 2.1"

        freon_table(21) = "-5   " & _
                          ",0.4965, 0.4633, 1224.5, 25.086 , 193.31, 355.22, 0.9755, 1.5821, 1.3269, 0.9199, 76.982, 12.976, 215.20 , 11.788, 2.0"

        freon_table(22) = "-4   " & _
                          ",0.5132, 0.4794, 1220.7, 25.946 , 194.64, 355.75, 0.9804, 1.5818, 1.3306, 0.9251, 76.561, 13.067, 212.08 , 11.840, 2.0"

        freon_table(23) = "-3   " & _
                          ",0.5302, 0.4959, 1216.9, 26.829 , 195.97, 356.29, 0.9853, 1.5814, 1.3343, 0.9303, 76.142, 13.159, 209.01 , 11.892, 2.0"

        freon_table(24) = "-2   " & _
                          ",0.5477, 0.5128, 1213.1, 27.737 , 197.31, 356.82, 0.9902, 1.5811, 1.3382, 0.9356, 75.723, 13.251, 206.00 , 11.944, 2.0"

        freon_table(25) = "-1   " & _
                          ",0.5656, 0.5301, 1209.2, 28.671 , 198.65, 357.34, 0.9951, 1.5808, 1.3421, 0.9410, 75.306, 13.343, 203.05 , 11.996, 2.0"

        freon_table(26) = "0    " & _
                          ",0.5840, 0.5479, 1205.3, 29.630 , 200.00, 357.87, 1.0000, 1.5804, 1.3461, 0.9465, 74.890, 13.436, 200.14 , 12.049, 2.0"

        freon_table(27) = "1    " & _
                          ",0.6028, 0.5661, 1201.4, 30.615 , 201.35, 358.39, 1.0049, 1.5801, 1.3502, 0.9520, 74.475, 13.530, 197.28 , 12.102, 1.9"

        freon_table(28) = "2    " & _
                          ",0.6220, 0.5848, 1197.4, 31.627 , 202.70, 358.90, 1.0097, 1.5798, 1.3543, 0.9577, 74.060, 13.624, 194.47 , 12.154, 1.9"

        freon_table(29) = "3    " & _
                          ",0.6417, 0.6039, 1193.4, 32.667 , 204.06, 359.41, 1.0146, 1.5795, 1.3586, 0.9634, 73.647, 13.719, 191.70 , 12.207, 1.9"

        freon_table(30) = "4    " & _
                          ",0.6619, 0.6235, 1189.4, 33.735 , 205.42, 359.92, 1.0195, 1.5792, 1.3629, 0.9693, 73.235, 13.815, 188.98 , 12.261, 1.9"

        freon_table(31) = "5    " & _
                          ",0.6826, 0.6436, 1185.4, 34.832 , 206.79, 360.42, 1.0243, 1.5789, 1.3674, 0.9752, 72.824, 13.911, 186.31 , 12.314, 1.9"

        freon_table(32) = "6    " & _
                          ",0.7037, 0.6642, 1181.3, 35.960 , 208.16, 360.92, 1.0292, 1.5786, 1.3719, 0.9813, 72.414, 14.008, 183.68 , 12.367, 1.9"

        freon_table(33) = "7    " & _
                          ",0.7253, 0.6852, 1177.2, 37.117 , 209.53, 361.42, 1.0340, 1.5783, 1.3766, 0.9875, 72.005, 14.107, 181.09 , 12.421, 1.9"

        freon_table(34) = "8    " & _
                          ",0.7474, 0.7067, 1173.1, 38.307 , 210.91, 361.91, 1.0389, 1.5781, 1.3813, 0.9939, 71.596, 14.207, 178.54 , 12.475, 1.8"

        freon_table(35) = "9    " & _
                          ",0.7700, 0.7288, 1168.9, 39.528 , 212.29, 362.39, 1.0437, 1.5778, 1.3862, 1.0004, 71.189, 14.309, 176.03 , 12.529, 1.8"

        freon_table(36) = "10   " & _
                          ",0.7931, 0.7513, 1164.7, 40.783 , 213.68, 362.87, 1.0485, 1.5775, 1.3912, 1.0071, 70.782, 14.411, 173.55 , 12.583, 1.8"

        freon_table(37) = "11   " & _
                          ",0.8167, 0.7744, 1160.5, 42.071 , 215.07, 363.35, 1.0534, 1.5772, 1.3963, 1.0138, 70.377, 14.517, 171.12 , 12.638, 1.8"

        freon_table(38) = "12   " & _
                          ",0.8408, 0.7980, 1156.2, 43.395 , 216.47, 363.82, 1.0582, 1.5769, 1.4015, 1.0208, 69.972, 14.626, 168.72 , 12.692, 1.8"

        freon_table(39) = "13   " & _
                          ",0.8655, 0.8221, 1151.9, 44.755 , 217.87, 364.29, 1.0630, 1.5766, 1.4069, 1.0280, 69.568, 14.736, 166.35 , 12.747, 1.7"

        freon_table(40) = "14   " & _
                          ",0.8907, 0.8468, 1147.6, 46.151 , 219.28, 364.75, 1.0679, 1.5763, 1.4124, 1.0353, 69.165, 14.847, 164.02 , 12.802, 1.7"

        freon_table(41) = "15   " & _
                          ",0.9165, 0.8720, 1143.2, 47.586 , 220.69, 365.20, 1.0727, 1.5760, 1.4181, 1.0428, 68.763, 14.960, 161.72 , 12.857, 1.7"

        freon_table(42) = "16   " & _
                          ",0.9428, 0.8977, 1138.8, 49.060 , 222.11, 365.65, 1.0775, 1.5757, 1.4239, 1.0506, 68.362, 15.075, 159.46 , 12.912, 1.7"

        freon_table(43) = "17   " & _
                          ",0.9696, 0.9241, 1134.3, 50.574 , 223.53, 366.09, 1.0824, 1.5755, 1.4298, 1.0585, 67.961, 15.192, 157.22 , 12.968, 1.7"

        freon_table(44) = "18   " & _
                          ",0.9971, 0.9510, 1129.8, 52.130 , 224.96, 366.53, 1.0872, 1.5751, 1.4360, 1.0668, 67.562, 15.364, 155.02 , 13.056, 1.7"

        freon_table(45) = "19   " & _
                          ",1.0251, 0.9785, 1125.3, 53.728 , 226.39, 366.96, 1.0920, 1.5748, 1.4423, 1.0752, 67.163, 15.491, 152.84 , 13.120, 1.6"

        freon_table(46) = "20   " & _
                          ",1.0537, 1.0066, 1120.7, 55.371 , 227.83, 367.38, 1.0969, 1.5745, 1.4488, 1.0840, 66.764, 15.620, 150.70 , 13.189, 1.6"

        freon_table(47) = "21   " & _
                          ",1.0829, 1.0353, 1116.1, 57.059 , 229.27, 367.80, 1.1017, 1.5742, 1.4555, 1.0930, 66.366, 15.751, 148.58 , 13.259, 1.6"

        freon_table(48) = "22   " & _
                          ",1.1127, 1.0645, 1111.4, 58.794 , 230.72, 368.21, 1.1065, 1.5739, 1.4624, 1.1023, 65.969, 15.885, 146.49 , 13.331, 1.6"

        freon_table(49) = "23   " & _
                          ",1.1430, 1.0944, 1106.7, 60.577 , 232.18, 368.61, 1.1113, 1.5736, 1.4696, 1.1120, 65.573, 16.021, 144.42 , 13.403, 1.6"

        freon_table(50) = "24   " & _
                          ",1.1740, 1.1249, 1101.9, 62.410 , 233.64, 369.00, 1.1162, 1.5732, 1.4769, 1.1220, 65.177, 16.159, 142.38 , 13.478, 1.6"

        freon_table(51) = "25   " & _
                          ",1.2057, 1.1561, 1097.1, 64.295 , 235.11, 369.39, 1.1210, 1.5729, 1.4845, 1.1324, 64.782, 16.301, 140.36 , 13.553, 1.6"

        freon_table(52) = "26   " & _
                          ",1.2379, 1.1879, 1092.2, 66.233 , 236.59, 369.77, 1.1259, 1.5725, 1.4924, 1.1431, 64.388, 16.445, 138.37 , 13.630, 1.5"

        freon_table(53) = "27   " & _
                          ",1.2708, 1.2203, 1087.2, 68.227 , 238.07, 370.14, 1.1307, 1.5721, 1.5006, 1.1543, 63.993, 16.592, 136.39 , 13.709, 1.5"

        freon_table(54) = "28   " & _
                          ",1.3044, 1.2534, 1082.2, 70.277 , 239.56, 370.50, 1.1356, 1.5717, 1.5090, 1.1659, 63.600, 16.743, 134.44 , 13.789, 1.5"

        freon_table(55) = "29   " & _
                          ",1.3385, 1.2872, 1077.2, 72.387 , 241.05, 370.86, 1.1404, 1.5713, 1.5178, 1.1779, 63.207, 16.897, 132.52 , 13.871, 1.5"

        freon_table(56) = "30   " & _
                          ",1.3734, 1.3216, 1072.1, 74.558 , 242.56, 371.20, 1.1453, 1.5709, 1.5268, 1.1905, 62.814, 17.054, 130.61 , 13.955, 1.5"

        freon_table(57) = "31   " & _
                          ",1.4089, 1.3567, 1066.9, 76.792 , 244.07, 371.54, 1.1501, 1.5705, 1.5363, 1.2035, 62.422, 17.215, 128.72 , 14.040, 1.4"

        freon_table(58) = "32   " & _
                          ",1.4452, 1.3926, 1061.6, 79.093 , 245.59, 371.86, 1.1550, 1.5701, 1.5461, 1.2172, 62.030, 17.380, 126.85 , 14.128, 1.4"

        freon_table(59) = "33   " & _
                          ",1.4821, 1.4291, 1056.3, 81.462 , 247.11, 372.18, 1.1599, 1.5696, 1.5563, 1.2314, 61.638, 17.549, 124.99 , 14.217, 1.4"

        freon_table(60) = "34   " & _
                          ",1.5197, 1.4663, 1050.9, 83.903 , 248.65, 372.49, 1.1648, 1.5691, 1.5670, 1.2463, 61.247, 17.723, 123.16 , 14.309, 1.4"

        freon_table(61) = "35   " & _
                          ",1.5580, 1.5043, 1045.4, 86.417 , 250.19, 372.78, 1.1697, 1.5687, 1.5781, 1.2619, 60.856, 17.901, 121.34 , 14.403, 1.4"

        freon_table(62) = "36   " & _
                          ",1.5970, 1.5430, 1039.9, 89.009 , 251.75, 373.06, 1.1746, 1.5681, 1.5898, 1.2782, 60.466, 18.084, 119.53 , 14.500, 1.4"

        freon_table(63) = "37   " & _
                          ",1.6368, 1.5825, 1034.3, 91.682 , 253.31, 373.33, 1.1795, 1.5676, 1.6020, 1.2953, 60.075, 18.273, 117.74 , 14.599, 1.3"

        freon_table(64) = "38   " & _
                          ",1.6773, 1.6227, 1028.5, 94.439 , 254.88, 373.59, 1.1845, 1.5670, 1.6147, 1.3132, 59.685, 18.467, 115.97 , 14.700, 1.3"

        freon_table(65) = "39   " & _
                          ",1.7186, 1.6636, 1022.7, 97.283 , 256.46, 373.84, 1.1894, 1.5665, 1.6281, 1.3321, 59.295, 18.667, 114.21 , 14.805, 1.3"

        freon_table(66) = "40   " & _
                          ",1.7606, 1.7054, 1016.8, 100.22 , 258.05, 374.07, 1.1944, 1.5659, 1.6423, 1.3520, 58.905, 18.873, 112.46 , 14.913, 1.3"

        freon_table(67) = "41   " & _
                          ",1.8033, 1.7479, 1010.8, 103.25 , 259.65, 374.29, 1.1993, 1.5652, 1.6571, 1.3730, 58.515, 19.086, 110.72 , 15.023, 1.3"

        freon_table(68) = "42   " & _
                          ",1.8469, 1.7913, 1004.7, 106.39 , 261.27, 374.49, 1.2043, 1.5645, 1.6728, 1.3952, 58.125, 19.307, 108.99 , 15.137, 1.3"

        freon_table(69) = "43   " & _
                          ",1.8912, 1.8354, 998.51, 109.63 , 262.89, 374.68, 1.2093, 1.5639, 1.6894, 1.4187, 57.736, 19.535, 107.27 , 15.255, 1.2"

        freon_table(70) = "44   " & _
                          ",1.9364, 1.8804, 992.18, 112.98 , 264.53, 374.85, 1.2144, 1.5631, 1.7069, 1.4436, 57.346, 19.772, 105.56 , 15.377, 1.2"

        freon_table(71) = "45   " & _
                          ",1.9823, 1.9262, 985.73, 116.45 , 266.18, 375.01, 1.2194, 1.5623, 1.7256, 1.4701, 56.956, 20.018, 103.86 , 15.502, 1.2"

        freon_table(72) = "46   " & _
                          ",2.0291, 1.9729, 979.15, 120.04 , 267.84, 375.15, 1.2245, 1.5615, 1.7454, 1.4984, 56.567, 20.287, 102.17 , 15.632, 1.2"

        freon_table(73) = "47   " & _
                          ",2.0767, 2.0204, 972.44, 123.77 , 269.52, 375.26, 1.2296, 1.5607, 1.7666, 1.5286, 56.178, 20.568, 100.48 , 15.767, 1.2"

        freon_table(74) = "48   " & _
                          ",2.1252, 2.0688, 965.58, 127.63 , 271.21, 375.36, 1.2347, 1.5598, 1.7893, 1.5609, 55.789, 20.862, 98.797 , 15.907, 1.1"

        freon_table(75) = "49   " & _
                          ",2.1745, 2.1181, 958.57, 131.65 , 272.92, 375.44, 1.2398, 1.5589, 1.8136, 1.5956, 55.400, 21.169, 97.117 , 16.052, 1.1"

        freon_table(76) = "50   " & _
                          ",2.2246, 2.1683, 951.40, 135.82 , 274.64, 375.49, 1.2450, 1.5579, 1.8398, 1.6330, 55.012, 21.491, 95.440 , 16.203, 1.1"

        freon_table(77) = "51   " & _
                          ",2.2757, 2.2195, 944.05, 140.15 , 276.39, 375.53, 1.2502, 1.5568, 1.8680, 1.6734, 54.624, 21.828, 93.764 , 16.361, 1.1"

        freon_table(78) = "52   " & _
                          ",2.3276, 2.2715, 936.52, 144.67 , 278.15, 375.53, 1.2555, 1.5557, 1.8987, 1.7173, 54.237, 22.184, 92.088 , 16.525, 1.1"

        freon_table(79) = "53   " & _
                          ",2.3805, 2.3245, 928.78, 149.38 , 279.93, 375.51, 1.2608, 1.5545, 1.9320, 1.7651, 53.850, 22.558, 90.410 , 16.697, 1.0"

        freon_table(80) = "54   " & _
                          ",2.4343, 2.3785, 920.83, 154.30 , 281.73, 375.46, 1.2661, 1.5533, 1.9685, 1.8174, 53.465, 22.954, 88.729 , 16.877, 1.0"

        freon_table(81) = "55   " & _
                          ",2.4890, 2.4335, 912.64, 159.45 , 283.55, 375.37, 1.2715, 1.5520, 2.0086, 1.8749, 53.082, 23.373, 87.043 , 17.066, 1.0"

        freon_table(82) = "56   " & _
                          ",2.5446, 2.4895, 904.20, 164.84 , 285.40, 375.25, 1.2769, 1.5505, 2.0528, 1.9384, 52.701, 23.817, 85.349 , 17.266, 1.0"

        freon_table(83) = "57   " & _
                          ",2.6013, 2.5465, 895.49, 170.50 , 287.28, 375.10, 1.2824, 1.5490, 2.1020, 2.0091, 52.324, 24.291, 83.647 , 17.476, 0.9"

        freon_table(84) = "58   " & _
                          ",2.6589, 2.6045, 886.47, 176.45 , 289.18, 374.90, 1.2880, 1.5474, 2.1570, 2.0881, 51.950, 24.797, 81.932 , 17.699, 0.9"

        freon_table(85) = "59   " & _
                          ",2.7175, 2.6636, 877.11, 182.72 , 291.12, 374.66, 1.2936, 1.5457, 2.2191, 2.1773, 51.582, 25.339, 80.202 , 17.937, 0.9"

        freon_table(86) = "60   " & _
                          ",2.7771, 2.7238, 867.38, 189.35 , 293.09, 374.37, 1.2994, 1.5439, 2.2896, 2.2785, 51.222, 25.922, 78.454 , 18.189, 0.9"

        freon_table(87) = "61   " & _
                          ",2.8377, 2.7852, 857.24, 196.37 , 295.10, 374.02, 1.3052, 1.5419, 2.3707, 2.3947, 50.871, 26.553, 76.683 , 18.461, 0.8"

        freon_table(88) = "62   " & _
                          ",2.8994, 2.8477, 846.63, 203.85 , 297.15, 373.61, 1.3111, 1.5397, 2.4648, 2.5295, 50.534, 27.239, 74.885 , 18.752, 0.9"

        freon_table(89) = "63   " & _
                          ",2.9622, 2.9114, 835.48, 211.84 , 299.25, 373.13, 1.3171, 1.5374, 2.5757, 2.6876, 50.215, 27.989, 73.055 , 19.068, 0.9"

        freon_table(90) = "64   " & _
                          ",3.0260, 2.9763, 823.73, 220.41 , 301.41, 372.57, 1.3233, 1.5348, 2.7085, 2.8760, 49.919, 28.815, 71.184 , 19.413, 0.8"

        freon_table(91) = "65   " & _
                          ",3.0910, 3.0425, 811.26, 229.68 , 303.63, 371.91, 1.3297, 1.5320, 2.8706, 3.1042, 49.657, 29.733, 69.264 , 19.791, 0.7"

        freon_table(92) = "66   " & _
                          ",3.1571, 3.1099, 797.94, 239.75 , 305.93, 371.14, 1.3362, 1.5289, 3.0731, 3.3866, 49.441, 30.765, 67.282 , 20.211, 0.9"

        freon_table(93) = "67   " & _
                          ",3.2244, 3.1788, 783.59, 250.80 , 308.32, 370.24, 1.3430, 1.5254, 3.3340, 3.7450, 49.290, 31.941, 65.223 , 20.681, 0.7"

        freon_table(94) = "68   " & _
                          ",3.2929, 3.2491, 767.97, 263.08 , 310.83, 369.17, 1.3501, 1.5214, 3.6831, 4.2151, 49.229, 33.306, 63.065 , 21.217, 0.6"

        freon_table(95) = "69   " & _
                          ",3.3626, 3.3210, 750.69, 276.91 , 313.49, 367.90, 1.3576, 1.5169, 4.1749, 4.8586, 49.299, 34.927, 60.773 , 21.838, 0.5"

        freon_table(96) = "70   " & _
                          ",3.4335, 3.3945, 731.18, 292.84 , 316.34, 366.35, 1.3657, 1.5117, 4.9193, 5.7929, 49.567, 36.921, 58.295 , 22.578, 0.5"

        ' RefrigNam is set before any range check, so it is filled even when an error path below
        ' returns early.
        ARI.RefrigNam = "R434A"

        ' Only the value 2 selects the condenser path; every other HeatOrCool value, including 0,
        ' falls to the evaporator Else.
        If ARI.HeatOrCool = 2 Then  ' <--------------------------------------------- condensatore -------

            ' TE is tested raw and TU after CInt rounding, so TE = -25.4 passes and maps to row 1
            ' while TE = -25.6 fails; there is no upper limit on TE here, only the later TE + 5 >
            ' 70 test.
            If ARI.TE < -25 Or CInt(ARI.TU) < -25 Or CInt(ARI.TU) > 70 Then
                ' Fields not listed in this reset, such as GasInFract and InletSaturTemp, keep
                ' whatever they held before the call; ">>" and "??" mark the string fields as not
                ' computed.
                ARI.ErCode = "048"
                ARI.ErMesg = "REFRIGERANT DATA NOT FOUND"
                ARI.GasViscoPoise = 0
                ARI.ViscoPoise = 0
                ARI.GasDensity = 0
                ARI.LiqDensity = 0
                ARI.LiqConduct = 0
                ARI.CpRefGas = 0
                ARI.LiqHeatCapac = 0
                ARI.mH2oPerGrado = 0
                PressFreon = 0
                ARI.EvapoDeltEnt = 0
                ARI.FreonDJ = 0
                ARI.GasOutFract = 0
                ARI.EnvelopDrop = 0
                ARI.PreMax = ">>"
                ARI.TempMax = ">>"
                ARI.CatPed = "??"
                ExtraPED = 0
                Exit Sub
            End If

            ' The condenser reads row TE and the row one degree above it; for TE = 40 these are
            ' slots 66 and 67.
            Temps1 = freon_table(CInt(ARI.TE) + 26)
            Temps2 = freon_table(CInt(ARI.TE) + 1 + 26)

            ' Here the envelope drop comes from the row above TE, while the evaporator takes it
            ' from row TE itself; for TE = 42 this gives 1.2 instead of 1.3.
            rr3 = Val(Mid(Temps2, 121, 3))  ' drop envelope
            ARI.EnvelopDrop = rr3

            ' Temps3 is the row at the outlet temperature TU, used for subcooling, and StepTPres
            ' the row five degrees above TE, used for the maximum pressure.
            Temps3 = freon_table(CInt(ARI.TU) + 26)
            StepTPres = freon_table(CInt(ARI.TE) + 5 + 26)

            rr13 = ARI.TE
            r8 = ARI.TU

            ' The column mapping is the same in both branches: column 15 is the vapour viscosity,
            ' 14 the liquid viscosity, 5 and 4 the two densities, 12, 11 and 10 the conductivity
            ' and heat capacities.
            TempSat1 = Val(Mid(Temps1, 113, 6))
            TempSat2 = Val(Mid(Temps1, 104, 6))
            TempSat3 = Val(Mid(Temps1, 31, 7))
            TempSat4 = Val(Mid(Temps1, 23, 6))
            TempSat5 = Val(Mid(Temps1, 88, 6))
            TempSat6 = Val(Mid(Temps1, 80, 6))
            TempSat7 = Val(Mid(Temps1, 72, 6))

            ' Columns 6 and 7 of row TE; their difference gives EvapoDeltEnt below.
            PFL0 = Val(Mid(Temps1, 40, 6))
            PSF0 = Val(Mid(Temps1, 48, 6))
            TSF0 = Val(Mid(Temps3, 40, 6))   ' di saturazione per subcooling

            PFS0 = Val(Mid(Temps1, 15, 6))          ' pressione saturazione freon
            ' Third column one degree above TE, paired with PFS0 for the per-degree pressure rise.
            rr4 = Val(Mid(Temps2, 15, 6))

            ' For TE = 40 this is 1.7054 × 10 = 17.054.
            PressFreon = (PFS0 * 10)

            ' pressione massima lato alta
            TeStr = CStr(((Val(Mid(StepTPres, 15, 6)) * 10) - 1) * 1.15)
            ' PreMax is 1.15 × (p × 10 - 1) at TE + 5, not at TE; for TE = 40, row 45 gives
            ' (19.262 - 1) × 1.15 ≈ 21.0.
            ARI.PreMax = CStr(VirgP(TeStr))

            '-----------------------------------------------------------------------
            ARI.GasViscoPoise = TempSat1 / 100000
            ' Both viscosities are scaled down by 100000; for TE = 40 the vapour value 14.913
            ' becomes 0.00014913 and the liquid 112.46 becomes 0.0011246.
            ARI.ViscoPoise = TempSat2 / 100000

            ' For TE = 40, 100.22 becomes 0.10022 and 1016.8 becomes 1.0168.
            ARI.GasDensity = TempSat3 / 1000
            ARI.LiqDensity = TempSat4 / 1000

            ' Dividing by 4.1868 converts kilojoules to kilocalories, and 0.86 is the watt to kcal
            ' per hour factor.
            ARI.LiqConduct = TempSat5 / 1000 * 0.86
            ARI.CpRefGas = TempSat6 / 4.1868
            ARI.LiqHeatCapac = TempSat7 / 4.1868
            ' The pressure rise over one degree, scaled by 101.972; for TE = 40 it is (1.7479 -
            ' 1.7054) × 101.972 ≈ 4.33, and the evaporator takes the same difference against the
            ' row below instead.
            ARI.mH2oPerGrado = (rr4 - PFS0) * 101.972 / 1
            ' For TE = 40, (374.07 - 258.05) / 4.1868 ≈ 27.71.
            ARI.EvapoDeltEnt = (PSF0 - PFL0) / 4.1868

            ' Column 7 at TE minus column 6 at TU; for TE = 40 and TU = 35 it is (374.07 - 250.19)
            ' / 4.1868 ≈ 29.59.
            ARI.FreonDJ = ((PSF0 - TSF0) / 4.1868)

            ARI.GasOutFract = 1.0

            ' When TU equals TE, TSF0 equals PFL0, FreonDJ equals EvapoDeltEnt and the inlet
            ' fraction is 0; a lower TU makes FreonDJ larger and drives it below zero, -0.068 in
            ' the TE 40 / TU 35 case.
            ARI.GasInFract = ARI.GasOutFract - (ARI.FreonDJ / ARI.EvapoDeltEnt)

            ' condensatore short       
            If Math.Abs(ARI.TU - ARI.FluidSaturTemp) < 5 Then
                r8 = ARI.TU
                ' Within 5 degrees of FluidSaturTemp the subcooling result above is replaced:
                ' FreonDJ and GasOutFract are both divided by DecP of the recirculation value and
                ' the inlet fraction is forced to 0.
                ARI.FreonDJ = ARI.EvapoDeltEnt / DecP(ARI.Dati.Ricircolo)
                ARI.GasInFract = 0
                ARI.GasOutFract = 1 / DecP(ARI.Dati.Ricircolo)
            End If

            ' Subtracts the share of the envelope drop still to come; with GasInFract = 0 and TE =
            ' 40 the inlet is FluidSaturTemp - 1.3.
            ARI.InletSaturTemp = ARI.FluidSaturTemp - (ARI.EnvelopDrop * (1 - ARI.GasInFract))

            'PreMax
            PressFreon = (PFS0 * 10)

            ' Same row and formula as above, so PreMax keeps the same value.
            TeStr = CStr(((Val(Mid(StepTPres, 15, 6)) * 10) - 1) * 1.15)   ' Ps max
            ARI.PreMax = CStr(VirgP(TeStr))

            ' PsPrj is parsed back from the string VirgP produced, so it carries any formatting
            ' VirgP applied.
            PsPrj = Val(ARI.PreMax)

            ' With the 1.15 factor, TE = 60 reads row 65 and gives (30.425 - 1) × 1.15 ≈ 33.84,
            ' which passes, while TE = 61 reads row 66 and gives ≈ 34.61, which fails.
            If PsPrj > 34 Or CInt(ARI.TE) + 5 > 70 Then
                ' This path runs after all the properties above were computed, and it wipes them
                ' again.
                ARI.ErCode = "084"
                ARI.ErMesg = "REFRIGERANT DATA NOT FOUND - Ps max"
                ARI.GasViscoPoise = 0
                ARI.ViscoPoise = 0
                ARI.GasDensity = 0
                ARI.LiqDensity = 0
                ARI.LiqConduct = 0
                ARI.CpRefGas = 0
                ARI.LiqHeatCapac = 0
                ARI.mH2oPerGrado = 0
                PressFreon = 0
                ARI.EvapoDeltEnt = 0
                ARI.FreonDJ = 0
                ARI.GasOutFract = 0
                ARI.EnvelopDrop = 0
                ARI.PreMax = ">>"
                ARI.TempMax = ">>"
                ARI.CatPed = "??"
                ExtraPED = 0
                Exit Sub
            End If

            ' Temps9 starts from the temperature printed in the TE + 5 row, a whole degree even
            ' when TE is fractional.
            Temps9 = Val(Mid(StepTPres, 1, 4))
            ' For the condenser this floor applies while TE is at most 13: TE = 13 reads row 18
            ' and gives (9.51 - 1) × 1.15 ≈ 9.79, so PreMax becomes "10", while TE = 14 gives ≈
            ' 10.10 and goes to the loop.
            If Val(ARI.PreMax) < 10 Then
                ARI.PreMax = "10"
                ARI.TempMax = "21"
                PsPrj = 10
                Temps9 = 21
            Else
                ' Steps up one degree until p × 10 − 1 reaches PreMax or the rows run out, then backs
                ' off one. TempMax is therefore the highest whole degree still below PreMax. The start
                ' row is not tested; its p × 10 − 1 is below PreMax whenever it is positive, since
                ' PreMax is 1.15 times that value. For TE = 40 (PreMax ≈ 21.0), 50 °C gives 20.683 and
                ' 51 °C gives 21.195, so TempMax = 50.
                Do
                    Temps9 = Temps9 + 1
                    Temps5 = freon_table(CInt(Temps9 + 26))
                    Temps10 = (Val(Mid(Temps5, 15, 6)) * 10) - 1
                Loop Until Temps10 >= Val(ARI.PreMax) Or Temps9 > 70
                ' The loop stops at 71 at the latest, so after this step TempMax never exceeds 70.
                Temps9 = Temps9 - 1
                TeStr = CStr(Temps9)
                ARI.TempMax = CStr(VirgP(TeStr))
                ' Only this branch sets TsPrj; the floor branch above sets Temps9 to 21 but leaves
                ' TsPrj untouched.
                TsPrj = Temps9
            End If


        Else                ' <--------------------------------------------------------- evaporatore -------

            ' This guard is on TU, and on TE at the first row, since rows TE and TE - 1 are read.
            ' There is no Exit Sub; the Else holds the rest of the branch.
            If ARI.TU > 70 Or CInt(ARI.TE) < -24 Then
                ' Same reset as the condenser error, except that ExtraPED is written through ARI
                ' here.
                ARI.ErCode = "048"
                ARI.ErMesg = "REFRIGERANT DATA NOT FOUND"
                ARI.GasViscoPoise = 0
                ARI.ViscoPoise = 0
                ARI.GasDensity = 0
                ARI.LiqDensity = 0
                ARI.LiqConduct = 0
                ARI.CpRefGas = 0
                ARI.LiqHeatCapac = 0
                ARI.mH2oPerGrado = 0
                PressFreon = 0
                ARI.EvapoDeltEnt = 0
                ARI.FreonDJ = 0
                ARI.GasOutFract = 0
                ARI.EnvelopDrop = 0
                ARI.PreMax = ">>"
                ARI.TempMax = ">>"
                ARI.CatPed = "??"
                ARI.ExtraPED = 0
            Else
                ' The evaporator reads row TE and the row one degree below it; for TE = 0 these
                ' are slots 26 and 25.
                Temps1 = freon_table(CInt(ARI.TE) + 26)
                Temps2 = freon_table(CInt(ARI.TE) - 1 + 26)

                ' For TE = 0 this is 2.0, taken from the TE row itself.
                rr3 = Val(Mid(Temps1, 121, 3))  ' drop envelope
                ARI.EnvelopDrop = rr3

                rr13 = ARI.TE

                TempSat1 = Val(Mid(Temps1, 113, 6))
                TempSat2 = Val(Mid(Temps1, 104, 6))
                TempSat3 = Val(Mid(Temps1, 31, 7))
                TempSat4 = Val(Mid(Temps1, 23, 6))
                TempSat5 = Val(Mid(Temps1, 88, 6))
                TempSat6 = Val(Mid(Temps1, 80, 6))
                TempSat7 = Val(Mid(Temps1, 72, 6))

                PFL0 = Val(Mid(Temps1, 40, 6))
                PSF0 = Val(Mid(Temps1, 48, 6))

                PFS0 = Val(Mid(Temps1, 15, 6))          ' pressione saturazione freon

                ' Third column one degree below TE, so PFS0 - rr4 below stays positive as the
                ' table rises.
                rr4 = Val(Mid(Temps2, 15, 6))

                PressFreon = (PFS0 * 10)

                ' Unlike the condenser, PreMax here comes from the TE row itself; for TE = 40,
                ' (17.054 - 1) × 1.15 ≈ 18.46.
                TeStr = CStr((PressFreon - 1) * 1.15)
                ARI.PreMax = CStr(VirgP(TeStr))
                '------------------------------------------------------------------


                ARI.GasViscoPoise = TempSat1 / 100000
                ARI.ViscoPoise = TempSat2 / 100000

                ARI.GasDensity = TempSat3 / 1000
                ARI.LiqDensity = TempSat4 / 1000

                ' Same unit conversions as the condenser branch: 4.1868 for kJ to kcal, 0.86 for
                ' the conductivity.
                ARI.LiqHeatCapac = (TempSat7 / 4.1868)
                ARI.CpRefGas = (TempSat6 / 4.1868)
                ARI.LiqConduct = (TempSat5 / 1000 * 0.86)

                ' For TE = 0, (0.5479 - 0.5301) × 101.972 ≈ 1.82.
                ARI.mH2oPerGrado = ((PFS0 - rr4) * 101.972 / 1)

                ' For TE = 0, (357.87 - 200.00) / 4.1868 ≈ 37.71.
                ARI.EvapoDeltEnt = (PSF0 - PFL0) / 4.1868

                ' Latent heat plus vapour heat capacity times superheat; for TE = 0 and TU 5 above
                ' FluidSaturTemp it is 37.71 + 0.2261 × 5 ≈ 38.84, and a TU below FluidSaturTemp
                ' subtracts instead.
                ARI.FreonDJ = ((ARI.EvapoDeltEnt) + (ARI.CpRefGas * (ARI.TU - ARI.FluidSaturTemp)))

                PressFreon = (PFS0 * 10)

                ' Same row and formula as above, so PreMax keeps the same value.
                TeStr = CStr((PressFreon - 1) * 1.15)
                ARI.PreMax = CStr(VirgP(TeStr))

                PsPrj = Val(ARI.PreMax)

                ' Only the pressure is tested here: TE = 65 gives (30.425 - 1) × 1.15 ≈ 33.84 and
                ' passes, TE = 66 gives ≈ 34.61 and fails; this branch never writes GasInFract,
                ' GasOutFract or InletSaturTemp outside this reset.
                If PsPrj > 34 Then
                    ARI.ErCode = "084"
                    ARI.ErMesg = "REFRIGERANT DATA NOT FOUND - Ps max"
                    ARI.GasViscoPoise = 0
                    ARI.ViscoPoise = 0
                    ARI.GasDensity = 0
                    ARI.LiqDensity = 0
                    ARI.LiqConduct = 0
                    ARI.CpRefGas = 0
                    ARI.LiqHeatCapac = 0
                    ARI.mH2oPerGrado = 0
                    PressFreon = 0
                    ARI.EvapoDeltEnt = 0
                    ARI.FreonDJ = 0
                    ARI.GasOutFract = 0
                    ARI.EnvelopDrop = 0
                    ARI.PreMax = ">>"
                    ARI.TempMax = ">>"
                    ARI.CatPed = "??"
                    ARI.ExtraPED = 0
                    Exit Sub
                End If


                'PreMax
                Temps9 = Val(Mid(Temps1, 1, 4))
                ' The floor applies while TE is at most 18: row 18 gives (9.51 - 1) × 1.15 ≈ 9.79,
                ' while row 19 gives ≈ 10.10.
                If Val(ARI.PreMax) < 10 Then
                    ARI.PreMax = "10"
                    ARI.TempMax = "21"
                    PsPrj = 10
                    Temps9 = 21
                Else
                    ' The walk starts one degree above TE; for TE = 40 (PreMax ≈ 18.46), 45 gives
                    ' 18.262 and 46 gives 18.729, so TempMax = 45.
                    Do
                        Temps9 = Temps9 + 1
                        Temps5 = freon_table(CInt(Temps9 + 26))

                        Temps10 = (Val(Mid(Temps5, 15, 6)) * 10) - 1

                    Loop Until Temps10 >= Val(ARI.PreMax) Or Temps9 > 70
                    ' As in the condenser, stepping back keeps TempMax at 70 or below.
                    Temps9 = Temps9 - 1
                    TeStr = CStr(Temps9)
                    ARI.TempMax = CStr(VirgP(TeStr))
                    ' TsPrj is set only when the loop ran, not in the floor branch.
                    TsPrj = Temps9
                End If
            End If

        End If

    End Sub

End Class
