' Looks up saturated R410A properties for the temperature ARI.TE in a fixed-width text table built
' inside the routine. It converts them into the units that ARI carries, then derives a latent
' heat, a refrigerant enthalpy change, a pressure-per-degree gradient, a PreMax pressure and the
' table temperature that matches it. ARI is passed by reference and is the main output, but
' results also go to the shared fields AriType.PressFreon, AriType.PsPrj and AriType.TsPrj, and on
' one error path to publicPrezzi.ExtraPED. ARI.HeatOrCool selects one of two branches. Both parse
' the table the same way, but they differ in which rows they read and in how FreonDJ is formed.
' ARI.TE, ARI.TU, ARI.FluidSaturTemp and ARI.Dati.Ricircolo must be set before the call, and a
' temperature out of range or a PreMax above 47 ends the call with an error code and zeroed
' results.
Imports System.Math
''' <summary>
''' The class holds one shared routine and no instance state, so callers use
''' FREON_R410A.R410A_ThermCaract without creating an object.
''' </summary>
Public Class FREON_R410A
    'Ps 1,143/47,275 - Ts 70/-20 1 grado Kelvin
    'R407C,R134A: 1,14348/13,2677 - 1,1906/15,7442 - Ts 40/-20 1 grado Kelvin
    ' REFRIGERANT R410A LIQUID AND VAPOR PROPERTIES - I-P UNITS - 28 FEBRUARY 2003 
    ' ------------------------------------------------------
    '
    ' Temp	Press	LiqDens	LiqEnt	LiqSpHt	LiqCond		VapEnt	VapSpHt	LVap	VapDens	VapVisc
    ' F		psia	lb/ft3	Btu/lb	Btu/lbF	Btu/hft F	Btu/lb	Btu/lbF	Btu/lb	lb/ft3	lb/fthr
    '
    ' -40 	20.064 	82.546 	11.874		0.93126 	0.05929 	118.16 		0.2174 	106.29 	0.19222 	0.037401
    ' -35 	23.706 	82.056 	12.849		0.93696 	0.05939 	119.46 		0.2182 	106.61 	0.22567 	0.037697
    ' -30 	27.817 	81.562 	13.832		0.94254 	0.05948 	120.74 		0.2191 	106.91 	0.26294 	0.037992
    ' -25 	32.426 	81.065 	14.815		0.94802 	0.05955 	121.99 		0.2199 	107.17 	0.30438 	0.038286
    ' -20 	37.564 	80.564 	15.797		0.95337 	0.05961 	123.23 		0.2207 	107.43 	0.35034 	0.038580
    ' -15 	43.264 	80.061 	16.780		0.95863 	0.05966 	124.44 		0.2215 	107.67 	0.40117 	0.038873
    ' -10 	49.561 	79.555 	17.764		0.96382 	0.05969 	125.63 		0.2223 	107.91 	0.45723 	0.039166
    ' -5 	56.484 	79.046 	18.751		0.96896 	0.05970 	126.80 		0.2231 	108.13 	0.51887 	0.039459
    ' 0 	64.069 	78.534 	19.743		0.97405 	0.05970 	127.94 		0.2239 	108.33 	0.58647 	0.039751
    ' 5 	72.350 	78.019 	20.741		0.97911 	0.05968 	129.05 		0.2247 	108.52 	0.66042 	0.040043
    ' 10 	81.360 	77.502 	21.746		0.98416 	0.05964 	130.13 		0.2255 	108.70 	0.74112 	0.040335
    ' 15 	91.133 	76.982 	22.758		0.98922 	0.05958 	131.18 		0.2264 	108.85 	0.82898 	0.040627
    ' 20 	101.70 	76.458 	23.779		0.99432 	0.05950 	132.21 		0.2272 	108.98 	0.92443 	0.040919
    ' 25 	113.09 	75.931 	24.810		0.99947 	0.05940 	133.20 		0.2280 	109.09 	1.0279 	0.041211
    ' 30 	125.34 	75.399 	25.852		1.0047 	0.05928 	134.15 		0.2289 	109.18 	1.1404 	0.041504
    ' 35 	138.46 	74.863 	26.906		1.0100 	0.05912 	135.07 		0.2297 	109.24 	1.2627 	0.041797
    ' 40 	152.50 	74.322 	27.973		1.0154 	0.05894 	135.95 		0.2305 	109.28 	1.3953 	0.042090
    ' 45 	167.46 	73.775 	29.055		1.0209 	0.05872 	136.78 		0.2314 	109.30 	1.5386 	0.042385
    ' 50 	183.38 	73.221 	30.152		1.0265 	0.05846 	137.56 		0.2322 	109.26 	1.6934 	0.042682
    ' 55 	200.29 	72.659 	31.266		1.0323 	0.05817 	138.31 		0.2330 	109.18 	1.8601 	0.042982
    ' 60 	218.19 	72.089 	32.397		1.0383 	0.05783 	139.00 		0.2339 	109.06 	2.0393 	0.043284
    ' 65 	237.13 	71.509 	33.549		1.0446 	0.05744 	139.63 		0.2347 	108.87 	2.2318 	0.043589
    ' 70 	257.11 	70.919 	34.721		1.0512 	0.05699 	140.21 		0.2355 	108.60 	2.4379 	0.043901
    ' 75 	278.15 	70.318 	35.916		1.0582 	0.05648 	140.73 		0.2364 	108.24 	2.6586 	0.044222
    ' 80 	300.28 	69.704 	37.136		1.0659 	0.05589 	141.18 		0.2372 	107.78 	2.8945 	0.044560
    ' 85 	323.53 	69.077 	38.385		1.0743 	0.05520 	141.56 		0.2380 	107.19 	3.1466 	0.044928
    ' 90 	347.93 	68.434 	39.668		1.0838 	0.05438 	141.88 		0.2389 	106.48 	3.4162 	0.045339
    ' 95 	373.51 	67.775 	40.995		1.0948 	0.05339 	142.10 		0.2398 	105.60 	3.7046 	0.045828
    '100 	400.31 	67.094 	42.376		1.1079 	0.05220 	142.21 		0.2407 	104.54 	4.0141 	0.046417
    '105 	428.36 	66.387 	43.838		1.1236 	0.05073 	142.15 		0.2417 	103.27 	4.3468 	0.047159
    '110 	457.71 	65.651 	45.417		1.1436 	0.04882 	141.83 		0.2427 	101.72 	4.7069 	0.048497
    '115 	488.42 	64.875 	47.165		1.1716 	0.04623 	141.01 		0.2438 	99.754 	5.0976 	0.051130
    '120 	520.54 	64.045 	49.187		1.2279 	0.04166 	139.23 		0.2450 	96.715 	5.5243 	0.060559
    Public Shared Sub R410A_ThermCaract(ByRef ARI As AriType.Aridata)
        '-------------------------------------------------------------------
        Dim Vliq As Single
        Dim Condlqd As Single
        Dim Entaliq As Single
        Dim CpVap As Single
        Dim Entavap As Single 'Entalpia gas saturo a Tf
        ' Despite its name, EntaGas2 is read from the same sixth field as Entaliq, but on the row
        ' for TU instead of TE.
        Dim EntaGas2 As Single 'Entalpia gas sovrariscaldato
        Dim DensGas As Single
        Dim DensLiq As Single
        Dim ViscGas As Single
        Dim ViscLiq As Single
        Dim TempRiga As String
        Dim TempRiga1 As String
        Dim TempRiga2 As String
        Dim TempRiga3 As String
        Dim TempEnt As Single
        Dim TempUsc As Single
        Dim TempSat As Single
        Dim PreSat As Single
        Dim RifTE As Single
        Dim PresStr As String
        ' Only indexes 1 to 91 are filled, and the index is the whole-degree temperature plus 21,
        ' so -20 maps to 1 and 70 maps to 91.
        Dim TestoTabella(150) As String
        Dim PresSat As Single
        ' PressSup2 holds the pressure field of the neighbouring row: TE+1 in the HeatOrCool = 2
        ' branch and TE-1 in the other branch.
        Dim PressSup2 As Single
        ' -------------------------------------------------------------
        TestoTabella(1) = "-20  ,0.40066, 0.39930, 1245.1, 15.415,   170.44, 414.09, 0.88890, 1.8516, 1.4385, 0.98313, 122.67, 10.683,  226.05, 11.494"
        ' Every row is parsed by character position, not by splitting on commas, so each field
        ' must stay at its column. The columns are: temperature 1-4, fields read at 16, 25, 33,
        ' 43, 51, 76, 84, 93, 110 and 118, and fields at 7, 59, 68 and 101 that are never read.
        TestoTabella(2) = "-19  ,0.41595, 0.41454, 1241.6, 15.987,   171.88, 414.50, 0.89455, 1.8493, 1.4417, 0.98978, 122.01, 10.754,  222.72, 11.547"
        TestoTabella(3) = "-18  ,0.43169, 0.43023, 1238.0, 16.575,   173.33, 414.90, 0.90018, 1.8471, 1.4449, 0.99653, 121.36, 10.826,  219.46, 11.601"
        TestoTabella(4) = "-17  ,0.44788, 0.44637, 1234.4, 17.181,   174.78, 415.30, 0.90580, 1.8450, 1.4483, 1.0034 , 120.71, 10.898,  216.26, 11.655"
        TestoTabella(5) = "-16  ,0.46453, 0.46296, 1230.8, 17.805,   176.23, 415.70, 0.91140, 1.8428, 1.4517, 1.0103 , 120.06, 10.972,  213.12, 11.709"
        TestoTabella(6) = "-15  ,0.48165, 0.48003, 1227.1, 18.446,   177.69, 416.09, 0.91700, 1.8407, 1.4552, 1.0173 , 119.41, 11.047,  210.05, 11.764"
        TestoTabella(7) = "-14  ,0.49924, 0.49756, 1223.5, 19.106,   179.15, 416.47, 0.92259, 1.8386, 1.4587, 1.0244 , 118.77, 11.123,  207.03, 11.818"
        TestoTabella(8) = "-13  ,0.51733, 0.51559, 1219.8, 19.786,   180.61, 416.86, 0.92817, 1.8365, 1.4624, 1.0316 , 118.12, 11.200,  204.07, 11.873"
        TestoTabella(9) = "-12  ,0.53590, 0.53411, 1216.1, 20.484,   182.08, 417.23, 0.93374, 1.8344, 1.4662, 1.0389 , 117.48, 11.278,  201.17, 11.929"
        TestoTabella(10) = "-11  ,0.55498, 0.55312, 1212.4, 21.203,   183.55, 417.60, 0.93930, 1.8323, 1.4700, 1.0462 , 116.83, 11.358,  198.32, 11.984"
        TestoTabella(11) = "-10  ,0.57458, 0.57265, 1208.7, 21.942,   185.02, 417.97, 0.94486, 1.8303, 1.4740, 1.0537 , 116.19, 11.439,  195.52, 12.040"
        TestoTabella(12) = "-9   ,0.59469, 0.59270, 1204.9, 22.702,   186.50, 418.33, 0.95040, 1.8282, 1.4780, 1.0614 , 115.55, 11.521,  192.77, 12.096"
        TestoTabella(13) = "-8   ,0.61534, 0.61328, 1201.1, 23.484,   187.99, 418.68, 0.95594, 1.8262, 1.4822, 1.0691 , 114.91, 11.605,  190.08, 12.153"
        TestoTabella(14) = "-7   ,0.63652, 0.63440, 1197.3, 24.288,   189.47, 419.03, 0.96147, 1.8242, 1.4864, 1.0769 , 114.27, 11.690,  187.43, 12.210"
        TestoTabella(15) = "-6   ,0.65826, 0.65606, 1193.5, 25.114,   190.96, 419.38, 0.96699, 1.8222, 1.4908, 1.0849 , 113.64, 11.777,  184.83, 12.267"
        TestoTabella(16) = "-5   ,0.68055, 0.67828, 1189.6, 25.963,   192.46, 419.71, 0.97251, 1.8202, 1.4952, 1.0930 , 113.00, 11.865,  182.27, 12.324"
        TestoTabella(17) = "-4   ,0.70341, 0.70107, 1185.8, 26.836,   193.96, 420.04, 0.97802, 1.8182, 1.4998, 1.1012 , 112.37, 11.955,  179.76, 12.382"
        TestoTabella(18) = "-3   ,0.72684, 0.72443, 1181.9, 27.733,   195.46, 420.37, 0.98352, 1.8162, 1.5045, 1.1095 , 111.74, 12.046,  177.29, 12.440"
        TestoTabella(19) = "-2   ,0.75086, 0.74837, 1177.9, 28.655,   196.97, 420.69, 0.98902, 1.8143, 1.5094, 1.1180 , 111.11, 12.139,  174.86, 12.499"
        TestoTabella(20) = "-1   ,0.77548, 0.77291, 1174.0, 29.603,   198.48, 421.00, 0.99451, 1.8123, 1.5143, 1.1267 , 110.48, 12.235,  172.47, 12.558"
        ' This row for 0 sits at index 21, which is where the +21 offset in every lookup comes
        ' from.
        TestoTabella(21) = "0    ,0.80070, 0.79805, 1170.0, 30.576,   200.00, 421.31, 1.0000 , 1.8104, 1.5194, 1.1355 , 109.85, 12.332,  170.12, 12.617"
        TestoTabella(22) = "1    ,0.82654, 0.82381, 1166.0, 31.577,   201.52, 421.60, 1.0055 , 1.8084, 1.5247, 1.1445 , 109.22, 12.431,  167.81, 12.677"
        TestoTabella(23) = "2    ,0.85300, 0.85019, 1161.9, 32.605,   203.05, 421.90, 1.0110 , 1.8065, 1.5300, 1.1536 , 108.59, 12.532,  165.54, 12.737"
        TestoTabella(24) = "3    ,0.88010, 0.87720, 1157.8, 33.662,   204.58, 422.18, 1.0164 , 1.8046, 1.5355, 1.1629 , 107.97, 12.635,  163.30, 12.798"
        TestoTabella(25) = "4    ,0.90784, 0.90485, 1153.7, 34.747,   206.12, 422.46, 1.0219 , 1.8027, 1.5412, 1.1724 , 107.34, 12.741,  161.10, 12.859"
        TestoTabella(26) = "5    ,0.93623, 0.93315, 1149.6, 35.863,   207.66, 422.73, 1.0274 , 1.8007, 1.5470, 1.1822 , 106.72, 12.849,  158.93, 12.920"
        TestoTabella(27) = "6    ,0.96529, 0.96212, 1145.4, 37.009,   209.21, 422.99, 1.0328 , 1.7988, 1.5530, 1.1921 , 106.10, 12.959,  156.79, 12.982"
        TestoTabella(28) = "7    ,0.99502, 0.99176, 1141.2, 38.187,   210.77, 423.25, 1.0383 , 1.7969, 1.5592, 1.2022 , 105.48, 13.072,  154.69, 13.045"
        TestoTabella(29) = "8    ,1.0254 , 1.0221 , 1137.0, 39.397,   212.33, 423.49, 1.0438 , 1.7950, 1.5655, 1.2126 , 104.86, 13.187,  152.62, 13.108"
        TestoTabella(30) = "9    ,1.0565 , 1.0531 , 1132.7, 40.640,   213.89, 423.73, 1.0492 , 1.7931, 1.5720, 1.2233 , 104.25, 13.306,  150.57, 13.172"
        TestoTabella(31) = "10   ,1.0884 , 1.0848 , 1128.4, 41.917,   215.46, 423.96, 1.0547 , 1.7912, 1.5787, 1.2342 , 103.63, 13.402,  148.56, 13.359"
        TestoTabella(32) = "11   ,1.1209 , 1.1172 , 1124.0, 43.230,   217.04, 424.18, 1.0602 , 1.7893, 1.5856, 1.2454 , 103.01, 13.525,  146.58, 13.428"
        TestoTabella(33) = "12   ,1.1541 , 1.1504 , 1119.7, 44.579,   218.63, 424.39, 1.0656 , 1.7874, 1.5927, 1.2570 , 102.40, 13.652,  144.62, 13.498"
        TestoTabella(34) = "13   ,1.1881 , 1.1843 , 1115.2, 45.966,   220.22, 424.60, 1.0711 , 1.7855, 1.6000, 1.2688 , 101.79, 13.782,  142.69, 13.568"
        TestoTabella(35) = "14   ,1.2229 , 1.2189 , 1110.8, 47.390,   221.81, 424.79, 1.0765 , 1.7836, 1.6075, 1.2810 , 101.18, 13.915,  140.78, 13.640"
        TestoTabella(36) = "15   ,1.2584 , 1.2543 , 1106.3, 48.855,   223.42, 424.97, 1.0820 , 1.7816, 1.6152, 1.2935 , 100.57, 14.052,  138.90, 13.713"
        TestoTabella(37) = "16   ,1.2946 , 1.2905 , 1101.7, 50.360,   225.03, 425.14, 1.0875 , 1.7797, 1.6232, 1.3065 , 99.958, 14.193,  137.05, 13.787"
        TestoTabella(38) = "17   ,1.3317 , 1.3274 , 1097.1, 51.907,   226.64, 425.31, 1.0929 , 1.7778, 1.6315, 1.3198 , 99.350, 14.339,  135.22, 13.862"
        TestoTabella(39) = "18   ,1.3695 , 1.3651 , 1092.5, 53.497,   228.27, 425.46, 1.0984 , 1.7758, 1.6400, 1.3337 , 98.743, 14.488,  133.41, 13.937"
        TestoTabella(40) = "19   ,1.4082 , 1.4036 , 1087.8, 55.133,   229.90, 425.60, 1.1039 , 1.7739, 1.6488, 1.3479 , 98.138, 14.642,  131.62, 14.015"
        TestoTabella(41) = "20   ,1.4476 , 1.4430 , 1083.1, 56.814,   231.54, 425.73, 1.1094 , 1.7719, 1.6579, 1.3627 , 97.533, 14.800,  129.86, 14.093"
        TestoTabella(42) = "21   ,1.4879 , 1.4831 , 1078.3, 58.544,   233.19, 425.85, 1.1148 , 1.7700, 1.6673, 1.3780 , 96.930, 14.963,  128.11, 14.172"
        TestoTabella(43) = "22   ,1.5290 , 1.5241 , 1073.4, 60.323,   234.85, 425.95, 1.1203 , 1.7680, 1.6770, 1.3939 , 96.328, 15.132,  126.39, 14.253"
        TestoTabella(44) = "23   ,1.5709 , 1.5660 , 1068.6, 62.152,   236.51, 426.04, 1.1258 , 1.7660, 1.6870, 1.4105 , 95.726, 15.305,  124.68, 14.335"
        TestoTabella(45) = "24   ,1.6138 , 1.6087 , 1063.6, 64.035,   238.18, 426.12, 1.1313 , 1.7640, 1.6974, 1.4276 , 95.126, 15.485,  123.00, 14.419"
        TestoTabella(46) = "25   ,1.6574 , 1.6522 , 1058.6, 65.972,   239.86, 426.19, 1.1368 , 1.7619, 1.7082, 1.4455 , 94.527, 15.671,  121.33, 14.504"
        TestoTabella(47) = "26   ,1.7020 , 1.6967 , 1053.6, 67.966,   241.55, 426.25, 1.1424 , 1.7599, 1.7194, 1.4641 , 93.929, 15.862,  119.68, 14.590"
        TestoTabella(48) = "27   ,1.7475 , 1.7420 , 1048.4, 70.019,   243.25, 426.28, 1.1479 , 1.7578, 1.7310, 1.4835 , 93.332, 16.061,  118.05, 14.678"
        TestoTabella(49) = "28   ,1.7938 , 1.7883 , 1043.3, 72.133,   244.96, 426.31, 1.1534 , 1.7558, 1.7431, 1.5037 , 92.736, 16.267,  116.43, 14.768"
        TestoTabella(50) = "29   ,1.8411 , 1.8354 , 1038.0, 74.310,   246.68, 426.32, 1.1590 , 1.7537, 1.7556, 1.5249 , 92.141, 16.480,  114.83, 14.859"
        TestoTabella(51) = "30   ,1.8893 , 1.8835 , 1032.7, 76.553,   248.41, 426.31, 1.1645 , 1.7515, 1.7687, 1.5471 , 91.547, 16.701,  113.24, 14.953"
        TestoTabella(52) = "31   ,1.9385 , 1.9326 , 1027.3, 78.864,   250.15, 426.29, 1.1701 , 1.7494, 1.7823, 1.5703 , 90.955, 16.930,  111.67, 15.048"
        TestoTabella(53) = "32   ,1.9886 , 1.9826 , 1021.9, 81.246,   251.90, 426.25, 1.1757 , 1.7472, 1.7966, 1.5946 , 90.363, 17.168,  110.11, 15.145"
        TestoTabella(54) = "33   ,2.0397 , 2.0335 , 1016.4, 83.703,   253.66, 426.20, 1.1813 , 1.7450, 1.8114, 1.6202 , 89.772, 17.418,  108.57, 15.245"
        TestoTabella(55) = "34   ,2.0918 , 2.0855 , 1010.8, 86.237,   255.43, 426.12, 1.1869 , 1.7428, 1.8270, 1.6470 , 89.183, 17.680,  107.04, 15.346"
        TestoTabella(56) = "35   ,2.1449 , 2.1385 , 1005.1, 88.851,   257.22, 426.03, 1.1925 , 1.7405, 1.8433, 1.6753 , 88.594, 17.954,  105.52, 15.451"
        TestoTabella(57) = "36   ,2.1989 , 2.1924 , 999.32, 91.550,   259.01, 425.92, 1.1982 , 1.7382, 1.8605, 1.7052 , 88.007, 18.239,  104.01, 15.557"
        TestoTabella(58) = "37   ,2.2540 , 2.2474 , 993.47, 94.338,   260.82, 425.79, 1.2038 , 1.7359, 1.8785, 1.7367 , 87.420, 18.537,  102.51, 15.666"
        TestoTabella(59) = "38   ,2.3102 , 2.3035 , 987.52, 97.218,   262.65, 425.63, 1.2095 , 1.7335, 1.8976, 1.7700 , 86.835, 18.849,  101.02, 15.779"
        TestoTabella(60) = "39   ,2.3674 , 2.3605 , 981.48, 100.19,   264.48, 425.46, 1.2152 , 1.7311, 1.9176, 1.8054 , 86.250, 19.174,  99.545, 15.894"
        TestoTabella(61) = "40   ,2.4256 , 2.4187 , 975.33, 103.27,   266.33, 425.26, 1.2210 , 1.7286, 1.9389, 1.8429 , 85.667, 19.515,  98.076, 16.012"
        TestoTabella(62) = "41   ,2.4850 , 2.4779 , 969.08, 106.46,   268.20, 425.04, 1.2267 , 1.7261, 1.9615, 1.8827 , 85.085, 19.872,  96.614, 16.134"
        TestoTabella(63) = "42   ,2.5454 , 2.5383 , 962.72, 109.76,   270.08, 424.79, 1.2325 , 1.7235, 1.9855, 1.9252 , 84.504, 20.247,  95.161, 16.260"
        TestoTabella(64) = "43   ,2.6070 , 2.5998 , 956.23, 113.18,   271.98, 424.52, 1.2383 , 1.7209, 2.0112, 1.9707 , 83.924, 20.641,  93.713, 16.389"
        TestoTabella(65) = "44   ,2.6697 , 2.6624 , 949.62, 116.72,   273.90, 424.21, 1.2442 , 1.7182, 2.0386, 2.0193 , 83.345, 21.055,  92.271, 16.523"
        TestoTabella(66) = "45   ,2.7335 , 2.7261 , 942.88, 120.40,   275.84, 423.88, 1.2501 , 1.7155, 2.0680, 2.0715 , 82.768, 21.491,  90.834, 16.661"
        TestoTabella(67) = "46   ,2.7985 , 2.7911 , 935.99, 124.23,   277.80, 423.52, 1.2560 , 1.7127, 2.0997, 2.1277 , 82.192, 21.951,  89.400, 16.804"
        TestoTabella(68) = "47   ,2.8647 , 2.8572 , 928.95, 128.20,   279.77, 423.12, 1.2619 , 1.7098, 2.1340, 2.1884 , 81.617, 22.437,  87.969, 16.952"
        TestoTabella(69) = "48   ,2.9321 , 2.9245 , 921.75, 132.33,   281.77, 422.69, 1.2680 , 1.7069, 2.1712, 2.2541 , 81.044, 22.950,  86.539, 17.107"
        TestoTabella(70) = "49   ,3.0007 , 2.9930 , 914.37, 136.64,   283.80, 422.22, 1.2740 , 1.7038, 2.2117, 2.3256 , 80.472, 23.495,  85.109, 17.267"
        TestoTabella(71) = "50   ,3.0706 , 3.0628 , 906.80, 141.14,   285.85, 421.72, 1.2801 , 1.7007, 2.2560, 2.4036 , 79.902, 24.073,  83.678, 17.434"
        TestoTabella(72) = "51   ,3.1417 , 3.1339 , 899.03, 145.83,   287.93, 421.17, 1.2863 , 1.6975, 2.3048, 2.4892 , 79.334, 24.688,  82.244, 17.609"
        TestoTabella(73) = "52   ,3.2140 , 3.2062 , 891.03, 150.74,   290.03, 420.57, 1.2926 , 1.6941, 2.3587, 2.5834 , 78.769, 25.343,  80.805, 17.792"
        TestoTabella(74) = "53   ,3.2877 , 3.2799 , 882.79, 155.89,   292.17, 419.92, 1.2989 , 1.6906, 2.4187, 2.6877 , 78.206, 26.044,  79.360, 17.984"
        TestoTabella(75) = "54   ,3.3627 , 3.3549 , 874.27, 161.29,   294.35, 419.22, 1.3053 , 1.6871, 2.4858, 2.8040 , 77.647, 26.794,  77.905, 18.187"
        TestoTabella(76) = "55   ,3.4391 , 3.4313 , 865.46, 166.97,   296.57, 418.46, 1.3118 , 1.6833, 2.5616, 2.9343 , 77.092, 27.600,  76.438, 18.400"
        TestoTabella(77) = "56   ,3.5168 , 3.5090 , 856.31, 172.96,   298.83, 417.64, 1.3184 , 1.6794, 2.6476, 3.0814 , 76.543, 28.469,  74.956, 18.626"
        TestoTabella(78) = "57   ,3.5959 , 3.5882 , 846.80, 179.29,   301.13, 416.74, 1.3251 , 1.6753, 2.7463, 3.2489 , 76.000, 29.409,  73.456, 18.867"
        TestoTabella(79) = "58   ,3.6764 , 3.6687 , 836.86, 186.01,   303.50, 415.77, 1.3319 , 1.6711, 2.8605, 3.4415 , 75.468, 30.431,  71.933, 19.124"
        TestoTabella(80) = "59   ,3.7584 , 3.7508 , 826.45, 193.15,   305.92, 414.71, 1.3390 , 1.6666, 2.9944, 3.6653 , 74.948, 31.547,  70.382, 19.399"
        TestoTabella(81) = "60   ,3.8418 , 3.8344 , 815.49, 200.78,   308.41, 413.54, 1.3461 , 1.6618, 3.1533, 3.9287 , 74.447, 32.772,  68.797, 19.696"
        TestoTabella(82) = "61   ,3.9268 , 3.9195 , 803.90, 208.97,   310.99, 412.27, 1.3535 , 1.6567, 3.3450, 4.2431 , 73.970, 34.127,  67.171, 20.019"
        TestoTabella(83) = "62   ,4.0133 , 4.0061 , 791.57, 217.81,   313.66, 410.86, 1.3612 , 1.6513, 3.5807, 4.6253 , 73.530, 35.638,  65.494, 20.371"
        TestoTabella(84) = "63   ,4.1014 , 4.0944 , 778.34, 227.41,   316.44, 409.30, 1.3691 , 1.6455, 3.8773, 5.0999 , 73.141, 37.339,  63.754, 20.761"
        TestoTabella(85) = "64   ,4.1911 , 4.1843 , 764.04, 237.94,   319.35, 407.56, 1.3775 , 1.6392, 4.2617, 5.7049 , 72.828, 39.281,  61.936, 21.195"
        TestoTabella(86) = "65   ,4.2824 , 4.2760 , 748.40, 249.59,   322.43, 405.60, 1.3862 , 1.6322, 4.7792, 6.5027 , 72.624, 41.535,  60.017, 21.686"
        TestoTabella(87) = "66   ,4.3754 , 4.3693 , 731.03, 262.68,   325.73, 403.35, 1.3956 , 1.6245, 5.5129, 7.6026 , 72.586, 44.214,  57.968, 22.251"
        TestoTabella(88) = "67   ,4.4702 , 4.4645 , 711.34, 277.66,   329.32, 400.74, 1.4058 , 1.6158, 6.6326, 9.2151 , 72.804, 47.502,  55.739, 22.917"
        TestoTabella(89) = "68   ,4.5668 , 4.5616 , 688.29, 295.31,   333.32, 397.62, 1.4171 , 1.6056, 8.5449, 11.804 , 73.457, 51.752,  53.246, 23.729"
        TestoTabella(90) = "69   ,4.6651 , 4.6606 , 659.83, 317.07,   338.01, 393.72, 1.4304 , 1.5933, 12.496, 16.634 , 72.033, 57.742,  47.852, 24.778"
        ' The last row is at 70. The upper limit of 65 on TE keeps the TE+5 lookup on this row or
        ' below.
        TestoTabella(91) = "70   ,4.7653 , 4.7617 , 620.47, 346.39,   344.10, 388.43, 1.4477 , 1.5769, 24.523, 28.756 , 76.769, 67.856,  44.132, 26.282"
        ' -----------------------------------------------------------------------------------
        ARI.RefrigNam = "R410A"
        ' HeatOrCool = 2 takes the first branch, and every other value falls to the heating
        ' branch.
        If ARI.HeatOrCool = 2 Then
            ' Rows run from -20 to 70 for TE, TE+5 and TU, so error 048 is returned outside that
            ' range with all results cleared.
            If ARI.TE < -20 Or CInt(ARI.TE) > 65 Or CInt(ARI.TU) < -20 Or CInt(ARI.TU) > 70 Then
                ' The error path zeroes the numeric results and puts placeholder text in PreMax,
                ' TempMax and CatPed. GasInFract, InletSaturTemp and AriType.TsPrj are not
                ' touched, so they keep whatever earlier calls left.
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
                ' PressFreon is a shared field on AriType, so clearing it affects every reader,
                ' not just this ARI.
                AriType.PressFreon = 0
                ARI.EvapoDeltEnt = 0
                ARI.FreonDJ = 0
                ARI.GasOutFract = 0
                ARI.EnvelopDrop = 0
                ARI.PreMax = ">>"
                ARI.TempMax = ">>"
                ARI.CatPed = "??"
                ' This range-error path clears publicPrezzi.ExtraPED, while the 084 path below
                ' clears ARI.ExtraPED instead.
                publicPrezzi.ExtraPED = 0
                Exit Sub
            End If

            ' ----------- Lettura dati ------------------------------------------------------------
            TempRiga = TestoTabella(CInt(ARI.TE) + 21) 'Riga delle temperature
            ' CInt rounds to the nearest integer with halves going to even, so TE=2.5 reads row 2
            ' and TE=3.5 reads row 4. The row one degree above TE supplies the pressure for the
            ' gradient.
            TempRiga1 = TestoTabella(CInt(ARI.TE) + 1 + 21)
            ' The TU row is read only for EntaGas2.
            TempRiga3 = TestoTabella(CInt(ARI.TU) + 21) 'Temp. scarico
            ' The row five degrees above TE drives PreMax and is the starting point of the TempMax
            ' search.
            TempRiga2 = TestoTabella(CInt(ARI.TE) + 5 + 21) ' Temp.+ 5 Gradi
            TempEnt = ARI.TE
            TempUsc = ARI.TU
            ' The field at 118 is the last one, so Mid reads to the end of the string there.
            ViscGas = CSng(Val(Mid(TempRiga, 118, 6)))
            ViscLiq = CSng(Val(Mid(TempRiga, 110, 6)))
            ' Mid takes 7 characters here and usually picks up the trailing comma, but Val stops
            ' at the comma, so only the number is kept.
            DensGas = CSng(Val(Mid(TempRiga, 33, 7)))
            DensLiq = CSng(Val(Mid(TempRiga, 25, 6)))
            Condlqd = CSng(Val(Mid(TempRiga, 93, 6)))
            ' A six-character window truncates wider values: 0.98313 on the -20 row is read as
            ' 0.9831.
            CpVap = CSng(Val(Mid(TempRiga, 84, 6)))
            Vliq = CSng(Val(Mid(TempRiga, 76, 6)))
            Entaliq = CSng(Val(Mid(TempRiga, 43, 6)))
            ' Entaliq and Entavap come from fields 6 and 7 of the same TE row, and their
            ' difference becomes EvapoDeltEnt.
            Entavap = CSng(Val(Mid(TempRiga, 51, 6)))
            ' Because this reads field 6 of the TU row, FreonDJ below is vapour field 7 at TE
            ' minus field 6 at TU.
            EntaGas2 = CSng(Val(Mid(TempRiga3, 43, 6)))
            ' The third field, at position 16, is the one used as saturation pressure. The second
            ' field, at position 7, is never read.
            PreSat = CSng(Val(Mid(TempRiga, 16, 6)))
            ' The pressure step is later scaled by 101.972 into mH2oPerGrado. For TE=0 that is
            ' (0.82381 - 0.79805) * 101.972, about 2.627.
            PressSup2 = CSng(Val(Mid(TempRiga1, 16, 6)))

            ' ------------------------------ fine analisi su E - calcolo per U -----
            ARI.GasViscoPoise = ViscGas / 100000
            ' Both viscosities are divided by 100000, so at TE=0 the fields 12.617 and 170.12
            ' become 0.00012617 and 0.0017012.
            ARI.ViscoPoise = ViscLiq / 100000
            ' At TE=0 the densities 30.576 and 1170.0 become 0.030576 and 1.17.
            ARI.GasDensity = DensGas / 1000
            ARI.LiqDensity = DensLiq / 1000
            ' Dividing by 4.1868 converts from kJ to kcal. At TE=0, field 10 (1.5194) gives about
            ' 0.3629.
            ARI.LiqHeatCapac = CSng(Vliq / 4.1868)
            ARI.CpRefGas = CSng(CpVap / 4.1868)
            ' The divisor 1000 and the factor 0.86 (kcal/h per watt) scale field 12. At TE=0,
            ' 109.85 becomes about 0.0945.
            ARI.LiqConduct = CSng(Condlqd / 1000 * 0.86)
            ' ----------- CALCOLO delle CARATTERISTICHE TERMODINAMICHE ----------------------------------------------------
            ARI.mH2oPerGrado = CSng((PressSup2 - PreSat) * 101.972 / 1) ' Per grado di sottoraffreddamento
            'Calcolo del calore latente di evaporazione
            ARI.EvapoDeltEnt = CSng((Entavap - Entaliq) / (4.1868))
            'Qs.1 = freon J
            ARI.FreonDJ = CSng((Entavap - EntaGas2) / (4.1868))
            ' -------------------------------------------------------------------------------------------
            ' stesso calcolo eseguito sull'unita codice 6
            ARI.GasOutFract = 1.0#
            ' With EnvelopDrop at zero, InletSaturTemp below equals FluidSaturTemp. GasInFract is
            ' 1 - FreonDJ / EvapoDeltEnt; for TE=0 and TU=40 that is 1 - 37.02 / 52.86, about
            ' 0.30.
            ARI.EnvelopDrop = 0#
            ' Calcolo del grado di surriscaldamento in mandata
            ARI.GasInFract = ARI.GasOutFract - ARI.FreonDJ / ARI.EvapoDeltEnt

            ' ----- calcolo DJ (double Check) ed eventuale correzione
            If Abs(ARI.TU - ARI.FluidSaturTemp) < 5 Then
                ' se la temperatura di mandata e` compresa 
                ' nell'intervallo +-5C allora c'e` 
                'overfeed e quindi 
                TempUsc = ARI.TU
                ' Calcolo di DJ Freon
                ARI.FreonDJ = ARI.EvapoDeltEnt / AirUt2.DecP(ARI.Dati.Ricircolo)
                ' When TU is within 5 degrees of FluidSaturTemp, the overfeed case replaces the
                ' table-based FreonDJ and the fractions with values scaled by whatever AirUt2.DecP
                ' returns for Ricircolo. GasInFract then becomes zero.
                ARI.GasInFract = 0.0#
                ' GasOutFract becomes the reciprocal of the same AirUt2.DecP value that divided
                ' EvapoDeltEnt.
                ARI.GasOutFract = 1 / AirUt2.DecP(ARI.Dati.Ricircolo)
            End If
            ' With EnvelopDrop zero, the subtraction vanishes and FluidSaturTemp is copied through
            ' unchanged.
            ARI.InletSaturTemp = ARI.FluidSaturTemp - ARI.EnvelopDrop * (1 - ARI.GasInFract)
            ' The loop below labels the pressure field times 10 as bar, so PressFreon is the TE
            ' saturation pressure in those units.
            AriType.PressFreon = PreSat * 10
            ' PreMax is (pressure at TE+5 times 10, minus 1) times 1.15. For TE=2 the row at 7
            ' gives (9.9176 - 1) * 1.15, about 10.255, before AirUt2.VirgP formats it.
            PresStr = CStr(((Val(Mid(TempRiga2, 16, 6)) * 10 - 1) * 1.15))
            ARI.PreMax = CStr(AirUt2.VirgP(PresStr))
            ' PsPrj is parsed back from the formatted text and stored on the shared AriType, so
            ' later callers see the last value computed.
            AriType.PsPrj = CSng(Val(ARI.PreMax))
            ' The threshold of 47 trips from TE=60 upward: TE=59 reads the row at 64 and gives
            ' about 46.97, while TE=60 reads the row at 65 and gives about 48.02.
            If AriType.PsPrj > 47 Then
                ' Error 084 clears the same results as error 048, but resets ARI.ExtraPED rather
                ' than publicPrezzi.ExtraPED.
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
                AriType.PressFreon = 0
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
            ' RifTE starts at the temperature text of the TE+5 row, so the search begins just
            ' above it.
            RifTE = Val(Mid(TempRiga2, 1, 4))
            ' A PreMax below 10 happens for TE of 1 or less. For example, TE=0 gives about 9.58,
            ' and then PreMax, TempMax and PsPrj are forced to 10 while AriType.TsPrj is left
            ' unchanged.
            If Val(ARI.PreMax) < 10 Then
                ARI.PreMax = "10"
                ARI.TempMax = "10"
                AriType.PsPrj = 10
                RifTE = 10
            Else
                ' The loop walks up one row at a time until a row's pressure value reaches PreMax.
                ' For TE=2 (PreMax about 10.255), rows 8 to 11 stay below it and row 12 gives
                ' 10.504, so the loop stops at 12.
                Do
                    RifTE += 1
                    TempRiga = TestoTabella(RifTE + 21)
                    ' The threshold for each row is the pressure field times 10 minus 1, the same
                    ' shape used to build PreMax but without the 1.15 factor.
                    PresSat = CSng(Val(Mid(TempRiga, 16, 6)) * 10 - 1) ' Ps BAR assolute soglia
                Loop Until PresSat >= Val(ARI.PreMax) Or RifTE > 70
                ' Stepping back one row gives the highest temperature still below PreMax, so the
                ' TE=2 example ends at 11. The RifTE > 70 bound caps the result at 70.
                RifTE -= 1
                PresStr = CStr(RifTE)
                ' TempMax is the text form of that temperature after AirUt2.VirgP.
                ARI.TempMax = CStr(AirUt2.VirgP(PresStr))
                ' TsPrj is written to the shared AriType only on this path.
                AriType.TsPrj = RifTE
            End If

            ' The cooling branch ends here, so nothing below it runs for HeatOrCool = 2.
            Exit Sub
        Else ' unita caldo
            ' Heating branch. TU is checked against 70 and TE against the first row, since the
            ' rows below are read at TE and TE-1.
            If ARI.TU > 70 Or CInt(ARI.TE) < -19 Then
                ' The heating range error clears the same set of results as the cooling one,
                ' including publicPrezzi.ExtraPED.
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
                AriType.PressFreon = 0
                ARI.EvapoDeltEnt = 0
                ARI.FreonDJ = 0
                ARI.GasOutFract = 0
                ARI.EnvelopDrop = 0
                ARI.PreMax = ">>"
                ARI.TempMax = ">>"
                ARI.CatPed = "??"
                ' As in the cooling branch, this path and the 084 path reset different ExtraPED
                ' fields.
                publicPrezzi.ExtraPED = 0
                Exit Sub
            End If
            ' ----------- Lettura dati ------------------------------------------------------------
            TempRiga = TestoTabella(CInt(ARI.TE) + 21) 'Riga delle temperature
            ' Heating reads the row one degree below TE, which needs TE of at least -19 so the
            ' index stays at 1 or above.
            TempRiga1 = TestoTabella(CInt(ARI.TE) - 1 + 21)
            TempSat = ARI.TE
            ' The field positions match the cooling branch exactly, so any change to the row
            ' layout must be made in both branches.
            ViscGas = CSng(Val(Mid(TempRiga, 118, 6)))
            ViscLiq = CSng(Val(Mid(TempRiga, 110, 6)))
            DensGas = CSng(Val(Mid(TempRiga, 33, 7)))
            DensLiq = CSng(Val(Mid(TempRiga, 25, 6)))
            Condlqd = CSng(Val(Mid(TempRiga, 93, 6)))
            CpVap = CSng(Val(Mid(TempRiga, 84, 6)))
            Vliq = CSng(Val(Mid(TempRiga, 76, 6)))
            Entaliq = CSng(Val(Mid(TempRiga, 43, 6)))
            Entavap = CSng(Val(Mid(TempRiga, 51, 6)))
            PreSat = CSng(Val(Mid(TempRiga, 16, 6)))
            ' PressSup2 here is the pressure one degree below TE, so the gradient below is taken
            ' as P(TE) - P(TE-1).
            PressSup2 = CSng(Val(Mid(TempRiga1, 16, 6)))

            ' Heating bases PressFreon and PreMax on the TE row itself rather than TE+5. For
            ' TE=40, (24.187 - 1) * 1.15 is about 26.665.
            AriType.PressFreon = PreSat * 10
            PresStr = CStr(((AriType.PressFreon - 1) * 1.15))
            ARI.PreMax = CStr(AirUt2.VirgP(PresStr))
            ' ------------------------------ fine analisi su E - calcolo per U -----
            ARI.GasViscoPoise = ViscGas / 100000
            ARI.ViscoPoise = ViscLiq / 100000
            ARI.GasDensity = DensGas / 1000
            ARI.LiqDensity = DensLiq / 1000
            ARI.LiqHeatCapac = CSng(Vliq / 4.1868)
            ARI.CpRefGas = CSng(CpVap / 4.1868)
            ARI.LiqConduct = CSng(Condlqd / 1000 * 0.86)
            ' ----------- CALCOLO delle CARATTERISTICHE TERMODINAMICHE ----------------------------------------------------
            ARI.mH2oPerGrado = CSng((PreSat - PressSup2) * 101.972 / 1) ' Per grado di sottoraffreddamento

            'Calcolo del calore latente di evaporazione
            ARI.EvapoDeltEnt = CSng((Entavap - Entaliq) / 4.1868)
            'Qs.1 = freon J
            ARI.EnvelopDrop = 0
            ' FreonDJ adds the latent heat to CpRefGas times the gap between TU and
            ' FluidSaturTemp. At TE=40, EvapoDeltEnt is about 37.96 and CpRefGas is 1.8429 /
            ' 4.1868, about 0.440, so a 10 degree gap gives about 42.36.
            ARI.FreonDJ = ARI.EvapoDeltEnt + ARI.CpRefGas * (ARI.TU - ARI.FluidSaturTemp)
            ' This repeats the PressFreon and PreMax computation from above with the same inputs,
            ' so the values do not change.
            AriType.PressFreon = PreSat * 10
            PresStr = CStr(((AriType.PressFreon - 1) * 1.15))
            ARI.PreMax = CStr(AirUt2.VirgP(PresStr))

            ' elimino i valori non estrapolabili
            AriType.PsPrj = CSng(Val(ARI.PreMax))
            ' In heating, the threshold of 47 trips from TE=65: the row at 64 gives about 46.97
            ' and the row at 65 gives about 48.02.
            If AriType.PsPrj > 47 Then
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
                AriType.PressFreon = 0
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
            ' The search starts from the TE row's own temperature, not from TE+5 as in cooling.
            RifTE = Val(Mid(TempRiga, 1, 4))
            ' PreMax falls below 10 for TE of 6 or less: the row at 6 gives about 9.91 and the row
            ' at 7 gives about 10.26.
            If Val(ARI.PreMax) < 10 Then
                ARI.PreMax = "10"
                ARI.TempMax = "10"
                AriType.PsPrj = 10
                RifTE = 10
            Else
                ' For TE=40 (PreMax about 26.665), rows 41 to 45 stay below it and row 46 gives
                ' 26.911, which stops the loop.
                Do
                    RifTE += 1
                    TempRiga = TestoTabella(RifTE + 21)
                    PresSat = CSng(Val(Mid(TempRiga, 16, 6)) * 10 - 1)  ' Ps BAR assolute soglia
                Loop Until PresSat >= Val(ARI.PreMax) Or RifTE > 70
                ' Stepping back one row leaves 45 in the TE=40 example, and that value becomes
                ' TempMax and TsPrj.
                RifTE -= 1
                PresStr = CStr(RifTE)
                ARI.TempMax = CStr(AirUt2.VirgP(PresStr))
                AriType.TsPrj = RifTE
            End If
            ' The heating branch returns here, after the shared fields and ARI have been set.
            Exit Sub
        End If
    End Sub

End Class
